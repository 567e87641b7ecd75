' Stand-in for DevExpress WPF core internals (DevExpress.Xpf.Core.Native), which are not served:
' the message box localizer the library's localizer derives from.
Imports DevExpress.Utils.Localization

Namespace DevExpress.Xpf.Core.Native
    ''' <summary>
    ''' The message box strings; a derived localizer fills its entries in PopulateStringTable.
    ''' </summary>
    Partial Public Class DXMessageBoxLocalizer
        Inherits XtraLocalizer(Of DXMessageBoxStringId)
    End Class
End Namespace
