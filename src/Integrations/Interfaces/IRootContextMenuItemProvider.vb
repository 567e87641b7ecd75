' Provider that, given a service locator, creates the root context menu items.
Imports EvvaLin.Interfaces

Namespace Integrations.Interfaces
    Public Interface IRootContextMenuItemProvider
        Inherits IContextMenuItemProvider

        Function CreateRoots(ByVal serviceLocator As IServiceLocator) As IEnumerable(Of IRootContextMenuItem)

    End Interface
End Namespace
