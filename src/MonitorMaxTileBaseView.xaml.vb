Partial Public Class MonitorMaxTileBaseView

End Class
