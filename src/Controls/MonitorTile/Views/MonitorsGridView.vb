Namespace Controls.MonitorTile.Views
    ''' <summary>
    ''' Declares no members, so it carries no state or behavior of its own.
    ''' </summary>
    Public Class MonitorsGridView
    End Class
End Namespace
