' Provider that, given a service locator, creates child context menu items, each carrying its
' parent Guid.
Imports EvvaLin.Interfaces

Namespace Integrations.Interfaces
    Public Interface IChildContextMenuItemProvider
        Inherits IContextMenuItemProvider

        Function CreateChildren(ByVal serviceLocator As IServiceLocator) As IEnumerable(Of IChildContextMenuItem)

    End Interface
End Namespace
