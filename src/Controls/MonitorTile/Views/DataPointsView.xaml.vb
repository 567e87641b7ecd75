' Loads the data points view's markup; no other logic lives here.
Namespace Controls.MonitorTile.Views
    Public Class DataPointsView

        Public Sub New()
            InitializeComponent()
        End Sub


    End Class


End Namespace
