' Contract for invalidating the root or child context menu items of a provider, with Try variants
' that report success as a Boolean instead of returning nothing.
Namespace Integrations.Interfaces
    Public Interface IInvalidateContextMenuItems
        Sub InvalidateRootContextMenuItems(ByVal provider As IRootContextMenuItemProvider)
        Sub InvalidateChildContextMenuItems(ByVal provider As IChildContextMenuItemProvider)
        Function TryInvalidateRootContextMenuItems(ByVal provider As IRootContextMenuItemProvider) As Boolean
        Function TryInvalidateChildContextMenuItems(ByVal provider As IChildContextMenuItemProvider) As Boolean

    End Interface
End Namespace
