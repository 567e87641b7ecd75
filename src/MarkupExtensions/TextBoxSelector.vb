' Attached SelectionSignal property that focuses a TextBox and selects all of its text whenever
' the value changes to True.
Imports System.Windows
Imports System.Windows.Controls

Namespace MarkupExtensions
Public Class TextBoxSelector
	Public Shared ReadOnly SelectionSignalProperty As DependencyProperty = DependencyProperty.RegisterAttached("SelectionSignal", GetType(Boolean), GetType(TextBoxSelector), New PropertyMetadata(False, New PropertyChangedCallback(AddressOf OnSelectionSignalChanged)))

	Private Shared Sub OnSelectionSignalChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
		' The callback runs only on a change, so the value must go back to False before another
		' True can select again.
		If CBool(e.NewValue) Then
			DirectCast(d, TextBox).Focus()
			DirectCast(d, TextBox).SelectAll()
		End If
	End Sub

	Public Shared Function GetSelectionSignal(dp As DependencyObject) As [Boolean]
		Return CBool(dp.GetValue(SelectionSignalProperty))
	End Function

	Public Shared Sub SetSelectionSignal(dp As DependencyObject, value As [Boolean])
		dp.SetValue(SelectionSignalProperty, value)
	End Sub
End Class
End Namespace
