Imports System.Windows

Namespace Controls.MonitorTile.Views

    Public Class PieChart


        Private Sub chart_MouseUp(sender As Object, e As Input.MouseButtonEventArgs)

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
