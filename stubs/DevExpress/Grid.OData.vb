' Stand-in for DevExpress WPF grid (DevExpress.Xpf.Grid), which is not served: the selection and
' current-item members of the grid that the OData server-mode helper uses, kept plain.
Imports System.Threading.Tasks
Imports System.Windows

Namespace DevExpress.Xpf.Grid
    Public Delegate Sub GridSelectionChangedEventHandler(ByVal sender As Object, ByVal e As GridSelectionChangedEventArgs)

    Public Delegate Sub CurrentItemChangedEventHandler(ByVal sender As Object, ByVal e As CurrentItemChangedEventArgs)

    Partial Public Class GridSelectionChangedEventArgs
        Inherits RoutedEventArgs
    End Class

    Partial Public Class CurrentItemChangedEventArgs
        Inherits RoutedEventArgs

        Public Sub New(ByVal oldItem As Object, ByVal newItem As Object)
            Me.OldItem = oldItem
            Me.NewItem = newItem
        End Sub

        Public ReadOnly Property OldItem As Object
        Public ReadOnly Property NewItem As Object
    End Class

    Partial Public Class GridControl
        Public Property ItemsSource As Object
        Public Property CurrentItem As Object

        Public Event SelectionChanged As GridSelectionChangedEventHandler
        Public Event CurrentItemChanged As CurrentItemChangedEventHandler

        ''' <summary>
        ''' The stand-in keeps no selection.
        ''' </summary>
        Public Function GetSelectedRowHandles() As Integer()
            Return New Integer() {}
        End Function

        ''' <summary>
        ''' The stand-in holds no rows.
        ''' </summary>
        Public Function GetRow(ByVal rowHandle As Integer) As Object
            Return Nothing
        End Function

        ''' <summary>
        ''' The stand-in finds no row: Integer.MinValue, the handle of no row.
        ''' </summary>
        Public Function FindRowByValueAsync(ByVal fieldName As String, ByVal value As Object) As Task(Of Integer)
            Return Task.FromResult(Integer.MinValue)
        End Function
    End Class
End Namespace
