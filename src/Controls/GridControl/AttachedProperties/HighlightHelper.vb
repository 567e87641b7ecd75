' Attached string property for grid cell editors: whenever its value changes on an in-place
' editor, that text becomes the editor's highlighted text, matched anywhere inside the cell text.
Imports System.Windows
Imports DevExpress.Xpf.Editors

Namespace Controls.GridControl.AttachedProperties
Friend Class HighlightHelper
    Public Shared ReadOnly HighlightProperty As DependencyProperty = DependencyProperty.RegisterAttached("Highlight", GetType(String), GetType(HighlightHelper), New UIPropertyMetadata(AddressOf OnHighlightChanged))

    Public Shared Function GetHighlight(dp As DependencyObject) As String
        Return CStr(dp.GetValue(HighlightProperty))
    End Function

    Public Shared Sub SetHighlight(dp As DependencyObject, value As String)
        dp.SetValue(HighlightProperty, value)
    End Sub

    ''' <summary>
    ''' Objects that are not IInplaceBaseEdit ignore the change. For editors, the criteria is reset
    ''' to Contains on every change, so a null value still switches the editor into Contains mode.
    ''' </summary>
    Private Shared Sub OnHighlightChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim inplaceBaseEdit = TryCast(dp, IInplaceBaseEdit)
        If inplaceBaseEdit IsNot Nothing Then
            inplaceBaseEdit.HighlightedText = CStr(e.NewValue)
            inplaceBaseEdit.HighlightedTextCriteria = HighlightedTextCriteria.Contains
        End If
    End Sub
End Class
End Namespace
