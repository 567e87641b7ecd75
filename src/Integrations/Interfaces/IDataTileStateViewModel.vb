' Contract for a data tile's state: object id, access date and age text, a refresh command, a
' loading flag and a tick.
Imports System.Windows.Input

Namespace Integrations.Interfaces
    Public Interface IDataTileStateViewModel
        ReadOnly Property ObjectId As Integer

        Property DataAccessDate As DateTime
        ReadOnly Property DataAge As String
        ReadOnly Property RefreshCommand As ICommand

        Property IsLoading As Boolean

        Sub Tick()
    End Interface
End Namespace
