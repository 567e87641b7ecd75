' Converts a mouse event on a DevExpress chart into the argument of the series point under the
' cursor. It returns Nothing when the source is not a SimpleDiagram2D, when no ChartControl
' encloses it, or when no point is hit.
Imports DevExpress.Xpf.Charts
Imports System.Windows.Input
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.LayoutControl

Namespace Controls.MonitorTile.Converters
    Public Class PieChartMouseEventArgsConverter
        Inherits DevExpress.Mvvm.UI.EventArgsConverterBase(Of MouseEventArgs)

        Protected Overrides Function Convert(ByVal sender As Object, ByVal args As MouseEventArgs) As Object

            If TypeOf args.Source IsNot SimpleDiagram2D Then Return Nothing
            Dim chartControl As ChartControl = DevExpress.Mvvm.UI.LayoutTreeHelper.GetVisualParents(args.Source).OfType(Of ChartControl)().FirstOrDefault()

            If chartControl Is Nothing Then Return Nothing
            ' Hit testing uses the cursor position relative to the chart control, not to the
            ' diagram that raised the event.
            Dim hitInfo As ChartHitInfo = chartControl.CalcHitInfo(args.GetPosition(chartControl))

            If hitInfo Is Nothing OrElse hitInfo.SeriesPoint Is Nothing Then Return Nothing
            ' Marked handled only when a point was hit.
            args.Handled = True
            Return hitInfo.SeriesPoint.Argument
        End Function
    End Class


End Namespace
