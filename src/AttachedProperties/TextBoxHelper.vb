Namespace AttachedProperties
    ''' <summary>
    ''' KeepFocus marks a TextBox that keeps keyboard focus when the window is clicked elsewhere
    ''' (see UtilityCommands.WindowMouseDownCommand).
    ''' </summary>
    Public Class TextBoxHelper
        Public Shared ReadOnly KeepFocusProperty As DependencyProperty = DependencyProperty.RegisterAttached("KeepFocus", GetType(Boolean), GetType(TextBoxHelper), New PropertyMetadata(False))

        Public Shared Function GetKeepFocus(dp As DependencyObject) As Boolean
            Return CBool(dp.GetValue(KeepFocusProperty))
        End Function

        Public Shared Sub SetKeepFocus(dp As DependencyObject, value As Boolean)
            dp.SetValue(KeepFocusProperty, value)
        End Sub
    End Class
End Namespace
