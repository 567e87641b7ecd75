' Stand-in for DevExpress WPF core internals (DevExpress.Xpf.Core.Native), which are not served:
' the message box localizer the library's localizer derives from, and the layout tree lookup.
Imports System.Windows
Imports System.Windows.Media
Imports DevExpress.Utils.Localization

Namespace DevExpress.Xpf.Core.Native
    ''' <summary>
    ''' The message box strings; a derived localizer fills its entries in PopulateStringTable.
    ''' </summary>
    Public Class DXMessageBoxLocalizer
        Inherits XtraLocalizer(Of DXMessageBoxStringId)
    End Class

    Public NotInheritable Class LayoutHelper
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The nearest logical or visual ancestor of type T, or Nothing.
        ''' </summary>
        Public Shared Function FindLayoutOrVisualParentObject(Of T As DependencyObject)(element As DependencyObject) As T
            Dim current = element
            While current IsNot Nothing
                If TypeOf current Is T Then Return DirectCast(current, T)
                current = If(LogicalTreeHelper.GetParent(current), If(TypeOf current Is Visual, VisualTreeHelper.GetParent(current), Nothing))
            End While
            Return Nothing
        End Function
    End Class
End Namespace
