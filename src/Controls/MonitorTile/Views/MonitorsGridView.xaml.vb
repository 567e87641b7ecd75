' Declares the MonitorsGridView class without adding any members of its own.
Namespace Controls.MonitorTile.Views
    Public Class MonitorsGridView

    End Class
End Namespace
