' Fills the DevExpress message box string table with the base defaults, then adds fixed uppercase
' captions for the Cancel, No, OK and Yes buttons.
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Core.Native

Namespace Services
    Friend Class MessageBoxLocalizer
        Inherits DXMessageBoxLocalizer

        Protected Overrides Sub PopulateStringTable()
            MyBase.PopulateStringTable()
            MyBase.AddString(DXMessageBoxStringId.Cancel, "CANCEL")
            MyBase.AddString(DXMessageBoxStringId.No, "NO")
            MyBase.AddString(DXMessageBoxStringId.Ok, "OK")
            MyBase.AddString(DXMessageBoxStringId.Yes, "YES")
        End Sub
    End Class
End Namespace
