' Context menu item that names, by Guid, the parent it belongs under.
Namespace Integrations.Interfaces
    Public Interface IChildContextMenuItem
        Inherits IContextMenuItem
        ReadOnly Property ParentGuid As Guid
    End Interface
End Namespace
