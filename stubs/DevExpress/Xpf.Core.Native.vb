' Stand-in for DevExpress WPF core internals (DevExpress.Xpf.Core.Native), which are not served:
' the message box string ids the library's localizer names.
Namespace DevExpress.Xpf.Core.Native
    Public Enum DXMessageBoxStringId
        Ok
        Cancel
        Yes
        No
    End Enum
End Namespace
