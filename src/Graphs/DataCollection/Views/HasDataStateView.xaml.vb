Namespace Graphs.DataCollection.Views

''' <summary>
''' Interaction logic for the HasDataState view.
''' </summary>
Public Class HasDataStateView

    ''' <summary>
    ''' Loads the chart control declared in HasDataStateView.xaml.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
