Imports DevExpress.Xpf.LayoutControl

Namespace Classes
'This class enables us to modify the styles of the tilelayoutcontrol
Public Class CustomTileLayoutControl
    Inherits TileLayoutControl

End Class
End Namespace
