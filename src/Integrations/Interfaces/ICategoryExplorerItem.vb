Imports IxbeDor.Interfaces
Imports EvvaLin.Interfaces
Imports IxbeDor.Controls.CategoryExplorer.Interfaces

Namespace Integrations.Interfaces
    ''' <summary>
    ''' Represents an action item to be displayed in the Control Center category explorer banner
    ''' </summary>
    Public Interface ICategoryExplorerItem
        ''' <summary>
        ''' Receives the service locator that the item uses to reach host services.
        ''' </summary>
        Sub Initialize(ByVal serviceLocator As IServiceLocator)

        ReadOnly Property MyGuid As Guid
        ''' <summary>
        ''' Places this item under the explorer object whose Guid matches.
        ''' </summary>
        ReadOnly Property ParentGuid As Guid

        ReadOnly Property Text As String
        ReadOnly Property Tooltip As String

        ReadOnly Property Command As IPermissionCommand
        ReadOnly Property ContextMenuItems As IEnumerable(Of ICategoryExplorerMenuItem)

    End Interface
End Namespace
