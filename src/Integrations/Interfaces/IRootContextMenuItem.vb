' Top-level context menu item, grouped under a context menu category Guid.
Namespace Integrations.Interfaces
    Public Interface IRootContextMenuItem
        Inherits IContextMenuItem
        ReadOnly Property ContextMenuCategory As Guid
    End Interface
End Namespace
