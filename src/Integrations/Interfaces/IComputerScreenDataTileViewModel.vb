' Contract for a computer screen data tile view model. It extends the base tile with type,
' category, icon and computer id, data-age and inventory information, and refresh, save, cancel
' and inventory commands. It also holds flags for maximized, loading, pending-change and access
' state.
Imports System.Windows.Input
Imports EvvaLin.Interfaces

Namespace Integrations.Interfaces
    Public Interface IComputerScreenDataTileViewModel
        Inherits ITileViewModel

        ReadOnly Property Type As IxbeDor.Classes.Constants.DataTileType
        ReadOnly Property Category As IxbeDor.Classes.Constants.DataTileCategory

        ReadOnly Property ShortName As String
        Property Icon As IxbeDor.Classes.Constants.Icons
        Property ComputerId As Integer

        ReadOnly Property DataAge As String

        ReadOnly Property QueryAppensions As IEnumerable(Of String)
        ReadOnly Property InventoryDate As String

        ReadOnly Property RefreshNormalTileCommand As ICommand
        ReadOnly Property RefreshMaximizedTileCommand As ICommand

        ReadOnly Property SavePendingChangesCommand As ICommand
        ReadOnly Property CancelPendingChangesCommand As ICommand
        ReadOnly Property InventoryCommand As ICommand

        Property IsMaximized As Boolean
        Property InitialLoad As Boolean
        Property ExigentData As Boolean

        Property DataAccessing As Boolean
        Property DataAccessDate As DateTime
        Property HasPendingChanges As Boolean

        Sub Tick()
        ''' <summary>
        ''' Sets a property chosen by name at run time, so callers need not know the concrete tile
        ''' type.
        ''' </summary>
        Sub SetPropertyValueByName(ByVal PropertyName As String, ByVal Value As Object)
        Sub RefreshDataBasisProperties()
        Sub RefreshViewProperties()
        Sub CheckAccessibility()

        ''' <summary>
        ''' Returns the dialog result, so the caller learns the user's answer after pending changes
        ''' are reported.
        ''' </summary>
        Function NotifyPendingChanges() As Services.IDialogService.DialogResult
        ''' <summary>
        ''' Nullable, so an implementation can report that no inventory date exists.
        ''' </summary>
        Function GetLastInventoryRunDate() As DateTime?
    End Interface
End Namespace
