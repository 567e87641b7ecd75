' Attached properties for TextBox. AllowedCharactersRegex blocks typed input that does not match
' the pattern. CornerRadius only stores a nullable value, and nothing in this class reads it.
' Setting a pattern hooks PreviewTextInput, Loaded and Unloaded. Unloading drops the input filter,
' and the load handler puts it back.
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace MarkupExtensions
Public Class TextBoxHelper

#Region "AllowedCharactersRegex"
	Public Shared ReadOnly AllowedCharactersRegexProperty As DependencyProperty = DependencyProperty.RegisterAttached("AllowedCharactersRegex", GetType(String), GetType(TextBoxHelper), New PropertyMetadata(AddressOf OnAllowedChanged))

	Public Shared Function GetAllowedCharactersRegex(dp As DependencyObject) As String
		Return CStr(dp.GetValue(AllowedCharactersRegexProperty))
	End Function

	Public Shared Sub SetAllowedCharactersRegex(dp As DependencyObject, value As String)
		dp.SetValue(AllowedCharactersRegexProperty, value)
	End Sub

#End Region

	Private Shared Sub OnAllowedChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
		' Removing before adding keeps a single subscription; a pattern cleared to Nothing leaves none.
		RemoveHandler DirectCast(dp, TextBox).PreviewTextInput, AddressOf PreviewTextInputHandler
		RemoveHandler DirectCast(dp, TextBox).Loaded, AddressOf LoadedHandler
		RemoveHandler DirectCast(dp, TextBox).Unloaded, AddressOf UnloadedHandler
		If e.NewValue IsNot Nothing Then
			AddHandler DirectCast(dp, TextBox).PreviewTextInput, AddressOf PreviewTextInputHandler
			AddHandler DirectCast(dp, TextBox).Loaded, AddressOf LoadedHandler
			AddHandler DirectCast(dp, TextBox).Unloaded, AddressOf UnloadedHandler
		End If
	End Sub

	Private Shared Sub PreviewTextInputHandler(sender As Object, e As TextCompositionEventArgs)
		' The pattern is read on every input event, so a changed pattern applies at once without
		' rewiring.
		Dim allowedRegex As String = GetAllowedCharactersRegex(DirectCast(sender, DependencyObject))
		' Regex.IsMatch succeeds on a match anywhere in the text. Example: pattern ^[0-9]$ lets
		' "7" through but marks "a" handled, so the character never reaches the box. An unanchored
		' [0-9] would pass any input that contains a digit.
		If (Not Regex.IsMatch(e.Text, allowedRegex)) Then
			e.Handled = True
		End If
	End Sub

	''' <summary>
	''' Stays attached while a pattern is set, so a reload attaches again what unloading dropped.
	''' </summary>
	Private Shared Sub LoadedHandler(sender As Object, e As EventArgs)
		RemoveHandler DirectCast(sender, TextBox).PreviewTextInput, AddressOf PreviewTextInputHandler
		AddHandler DirectCast(sender, TextBox).PreviewTextInput, AddressOf PreviewTextInputHandler
		RemoveHandler DirectCast(sender, TextBox).Unloaded, AddressOf UnloadedHandler
		AddHandler DirectCast(sender, TextBox).Unloaded, AddressOf UnloadedHandler
	End Sub

	''' <summary>
	''' Only the filter and this handler are removed. LoadedHandler stays hooked, so the next load
	''' restores both.
	''' </summary>
	Private Shared Sub UnloadedHandler(sender As Object, e As EventArgs)
		RemoveHandler DirectCast(sender, TextBox).PreviewTextInput, AddressOf PreviewTextInputHandler
		RemoveHandler DirectCast(sender, TextBox).Unloaded, AddressOf UnloadedHandler
	End Sub

	''' <summary>
	''' Registered with Nothing as the default and with no change callback, so setting it triggers
	''' nothing here.
	''' </summary>
	Public Shared ReadOnly CornerRadiusProperty As DependencyProperty = DependencyProperty.RegisterAttached("CornerRadius", GetType(CornerRadius?), GetType(TextBoxHelper), New PropertyMetadata(Nothing))
    
    Public Shared Function GetCornerRadius(dp As DependencyObject) As CornerRadius?
        Return CType(dp.GetValue(CornerRadiusProperty), CornerRadius?)
    End Function
    
    Public Shared Sub SetCornerRadius(dp As DependencyObject, value? As CornerRadius)
        dp.SetValue(CornerRadiusProperty, value)
    End Sub

End Class
End Namespace
