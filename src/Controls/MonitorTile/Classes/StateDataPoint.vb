' A data holder that pairs a state name with an integer value, implementing IStateDataPoint.
Namespace Controls.MonitorTile.Classes

    Public Class StateDataPoint
        Implements Interfaces.IStateDataPoint
        Public Property State As String _
            Implements Interfaces.IStateDataPoint.State
        Public Property Value As Integer _
            Implements Interfaces.IStateDataPoint.Value
    End Class

End Namespace
