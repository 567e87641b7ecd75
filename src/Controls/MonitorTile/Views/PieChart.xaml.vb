Imports System.Windows
Imports IxbeDor.Controls.MonitorTile.Interfaces

Namespace Controls.MonitorTile.Views

    Public Class PieChart


        ''' <summary>
        ''' A click on a slice runs the view model's DataPointClickedCommand with the slice's state.
        ''' </summary>
        Private Sub chart_MouseUp(sender As Object, e As Input.MouseButtonEventArgs)
            Dim hitInfo As DevExpress.Xpf.Charts.ChartHitInfo = chart.CalcHitInfo(e.GetPosition(chart))
            Dim viewModel = TryCast(DataContext, IStateDataPointsViewModel)
            If viewModel Is Nothing OrElse hitInfo Is Nothing OrElse hitInfo.SeriesPoint Is Nothing Then Return
            viewModel.DataPointClickedCommand.Execute(hitInfo.SeriesPoint.Argument)
        End Sub

        Private Sub chart_QueryChartCursor(sender As Object, e As DevExpress.Xpf.Charts.QueryChartCursorEventArgs)

        End Sub

        ''' <summary>
        ''' InitializeComponent must run first so the chart and Series fields exist before use.
        ''' </summary>
        Public Sub New()

            ' This call is required by the designer.
            InitializeComponent()

        End Sub

    End Class

End Namespace
