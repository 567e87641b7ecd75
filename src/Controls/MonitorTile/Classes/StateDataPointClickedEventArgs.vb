' Carries the name of the state whose data point was clicked to the event's handlers.
Namespace Controls.MonitorTile.Classes

    Public Class StateDataPointClickedEventArgs
        Inherits System.EventArgs

        Public Property StateName As String

        Public Sub New(StateName As String)
            Me.StateName = StateName
        End Sub
    End Class
End Namespace
