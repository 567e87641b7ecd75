' Base for context menu item providers, identified by a provider Guid.
Namespace Integrations.Interfaces
    Public Interface IContextMenuItemProvider
        ReadOnly Property ProviderGuid As Guid
    End Interface
End Namespace
