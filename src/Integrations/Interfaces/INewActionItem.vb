Imports IxbeDor.Interfaces
Imports EvvaLin.Interfaces

Namespace Integrations.Interfaces
    ''' <summary>
    ''' An action item which populates the new tile within Control Center summary and full list views.
    ''' Factoring from the client ControlCenter context facilitates the ability to then provide context specific
    ''' action items to populate responsive new item specs.
    ''' </summary>
    Public Interface INewActionItem

        ''' <summary>
        ''' Receives the service locator before the item supplies its text and command.
        ''' </summary>
        Sub Initialize(ByVal serviceLocator As IServiceLocator)
        ReadOnly Property Text As String
        ReadOnly Property Guid As Guid
        ReadOnly Property Command As IPermissionCommand

    End Interface
End Namespace
