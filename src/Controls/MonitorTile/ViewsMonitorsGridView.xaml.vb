Namespace Controls.MonitorTile
    ''' <summary>
    ''' Code-behind for the XAML view; it holds no logic of its own.
    ''' </summary>
    Public Class ViewsMonitorsGridView

    End Class
End Namespace
