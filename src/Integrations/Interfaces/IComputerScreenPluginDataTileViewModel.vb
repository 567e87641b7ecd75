Imports EvvaLin.Interfaces

Namespace Integrations.Interfaces
    ''' <summary>
    ''' Interface that mutes certain property definitions of IDataTileViewModel.CategoryDataTileViewModel and
    ''' illucidates the user specific set up these will undergo.
    ''' </summary>
    Public Interface IComputerScreenPluginDataTileViewModel
        Inherits IDataTileViewModel

        ReadOnly Property View As IDataTileView

        ''' <summary>
        ''' Specifies whether the data tile, when maximized, should refresh itself with the current context of the computer
        ''' screen
        ''' </summary>
        ReadOnly Property RefreshOnMaximized As Boolean

        ''' <summary>
        ''' Asynchronous, unlike the synchronous ChangeContext on tile state view models.
        ''' </summary>
        Function ChangeContext(ByVal ComputerId As Integer) As Task
        ''' <summary>
        ''' Receives the host and the starting computer. Later switches go through ChangeContext.
        ''' </summary>
        Sub Initialize(ByVal objectHost As IControlCenter6, ByVal computerId As Integer)
        Sub Tick()
    End Interface
End Namespace
