' Loads the empty pie chart view's markup and adds no behavior.
Namespace Controls.MonitorTile.Views
    Public Class EmptyPieChart
        Public Sub New()

            InitializeComponent()



        End Sub

    End Class


End Namespace
