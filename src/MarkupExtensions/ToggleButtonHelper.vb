' Attached properties that swap a ToggleButton's Content for a value per state: checked, unchecked
' or indeterminate. Setting any of the three to a non-null value hooks that state's event plus
' Loaded and Unloaded, and the state handler copies the matching value into Content. On load, the
' button re-hooks every state that has a value and shows the content for its current state.
' Unloading drops the state and unload handlers but keeps the load handler.
Imports System.Windows
Imports System.Windows.Controls.Primitives

Namespace MarkupExtensions
Public Class ToggleButtonHelper
	Public Shared ReadOnly CheckedContentProperty As DependencyProperty = DependencyProperty.RegisterAttached("CheckedContent", GetType(Object), GetType(ToggleButtonHelper), New PropertyMetadata(New PropertyChangedCallback(AddressOf CheckedContentChanged)))
	Public Shared ReadOnly UncheckedContentProperty As DependencyProperty = DependencyProperty.RegisterAttached("UncheckedContent", GetType(Object), GetType(ToggleButtonHelper), New PropertyMetadata(New PropertyChangedCallback(AddressOf UncheckedContentChanged)))
	Public Shared ReadOnly IndeterminateContentProperty As DependencyProperty = DependencyProperty.RegisterAttached("IndeterminateContent", GetType(Object), GetType(ToggleButtonHelper), New PropertyMetadata(New PropertyChangedCallback(AddressOf IndeterminateContentChanged)))

	''' <summary>
	''' Every getter and setter rejects a Nothing target with an ArgumentException naming dp.
	''' </summary>
	Public Shared Function GetCheckedContent(dp As DependencyObject) As Object
		If dp Is Nothing Then
			Throw New ArgumentException("dp")
		End If
		Return dp.GetValue(CheckedContentProperty)
	End Function

	Public Shared Function GetUncheckedContent(dp As DependencyObject) As Object
		If dp Is Nothing Then
			Throw New ArgumentException("dp")
		End If
		Return dp.GetValue(UncheckedContentProperty)
	End Function

	Public Shared Function GetIndeterminateContent(dp As DependencyObject) As Object
		If dp Is Nothing Then
			Throw New ArgumentException("dp")
		End If
		Return dp.GetValue(IndeterminateContentProperty)
	End Function

	Public Shared Sub SetCheckedContent(dp As DependencyObject, value As Object)
		If dp Is Nothing Then
			Throw New ArgumentException("dp")
		End If
		dp.SetValue(CheckedContentProperty, value)
	End Sub

	Public Shared Sub SetUncheckedContent(dp As DependencyObject, value As Object)
		If dp Is Nothing Then
			Throw New ArgumentException("dp")
		End If
		dp.SetValue(UncheckedContentProperty, value)
	End Sub

	Public Shared Sub SetIndeterminateContent(dp As DependencyObject, value As Object)
		If dp Is Nothing Then
			Throw New ArgumentException("dp")
		End If
		dp.SetValue(IndeterminateContentProperty, value)
	End Sub

	''' <summary>
	''' Setting a value does not change Content at once; Content follows only on the next state
	''' change or load. A Nothing value hooks nothing new and leaves earlier hooks in place, so a
	''' later check writes Nothing into Content.
	''' </summary>
	Private Shared Sub CheckedContentChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
		If e.NewValue IsNot Nothing Then
			RemoveHandler DirectCast(dp, ToggleButton).Checked, AddressOf CheckedHandler
			AddHandler DirectCast(dp, ToggleButton).Checked, AddressOf CheckedHandler
			RemoveHandler DirectCast(dp, ToggleButton).Loaded, AddressOf LoadedHandler
			AddHandler DirectCast(dp, ToggleButton).Loaded, AddressOf LoadedHandler
			RemoveHandler DirectCast(dp, ToggleButton).Unloaded, AddressOf UnloadedHandler
			AddHandler DirectCast(dp, ToggleButton).Unloaded, AddressOf UnloadedHandler
		End If
	End Sub

	''' <summary>
	''' Same wiring as the checked case, for the Unchecked event.
	''' </summary>
	Private Shared Sub UncheckedContentChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
		If e.NewValue IsNot Nothing Then
			RemoveHandler DirectCast(dp, ToggleButton).Unchecked, AddressOf UncheckedHandler
			AddHandler DirectCast(dp, ToggleButton).Unchecked, AddressOf UncheckedHandler
			RemoveHandler DirectCast(dp, ToggleButton).Loaded, AddressOf LoadedHandler
			AddHandler DirectCast(dp, ToggleButton).Loaded, AddressOf LoadedHandler
			RemoveHandler DirectCast(dp, ToggleButton).Unloaded, AddressOf UnloadedHandler
			AddHandler DirectCast(dp, ToggleButton).Unloaded, AddressOf UnloadedHandler
		End If
	End Sub

	''' <summary>
	''' Same wiring as the checked case, for the Indeterminate event.
	''' </summary>
	Private Shared Sub IndeterminateContentChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
		If e.NewValue IsNot Nothing Then
			RemoveHandler DirectCast(dp, ToggleButton).Indeterminate, AddressOf IndeterminateHandler
			AddHandler DirectCast(dp, ToggleButton).Indeterminate, AddressOf IndeterminateHandler
			RemoveHandler DirectCast(dp, ToggleButton).Loaded, AddressOf LoadedHandler
			AddHandler DirectCast(dp, ToggleButton).Loaded, AddressOf LoadedHandler
			RemoveHandler DirectCast(dp, ToggleButton).Unloaded, AddressOf UnloadedHandler
			AddHandler DirectCast(dp, ToggleButton).Unloaded, AddressOf UnloadedHandler
		End If
	End Sub

	''' <summary>
	''' When the values are set before the button loads, as they are from XAML, this also gives the
	''' button its initial Content.
	''' </summary>
	Private Shared Sub LoadedHandler(sender As Object, e As EventArgs)
		Dim tb = DirectCast(sender, ToggleButton)
		Dim content As Object = Nothing

		' A reload attaches again the state handlers that unloading dropped, for each state that
		' has content.
		CheckedContentChanged(tb, New DependencyPropertyChangedEventArgs(CheckedContentProperty, Nothing, tb.GetValue(CheckedContentProperty)))
		UncheckedContentChanged(tb, New DependencyPropertyChangedEventArgs(UncheckedContentProperty, Nothing, tb.GetValue(UncheckedContentProperty)))
		IndeterminateContentChanged(tb, New DependencyPropertyChangedEventArgs(IndeterminateContentProperty, Nothing, tb.GetValue(IndeterminateContentProperty)))

		' IsChecked is a nullable Boolean: no value means indeterminate, True means checked and
		' False means unchecked. Example: a button loaded with IsChecked True and CheckedContent
		' "On" shows "On". With no CheckedContent, its Content is left as it is.
		If Not tb.IsChecked.HasValue Then
			content = tb.GetValue(IndeterminateContentProperty)
			If content IsNot Nothing Then
				tb.Content = content
			End If
		ElseIf tb.IsChecked.GetValueOrDefault() Then
			content = tb.GetValue(CheckedContentProperty)
			If content IsNot Nothing Then
				tb.Content = content
			End If
		Else
			content = tb.GetValue(UncheckedContentProperty)
			If content IsNot Nothing Then
				tb.Content = content
			End If
		End If
	End Sub

	Private Shared Sub UnloadedHandler(sender As Object, e As EventArgs)
		Dim tb = DirectCast(sender, ToggleButton)
		' Unloading drops the handlers for every state; the load handler stays so the next load
		' attaches them again. The attached values remain on the button.
		RemoveHandler tb.Unloaded, AddressOf UnloadedHandler
		RemoveHandler tb.Checked, AddressOf CheckedHandler
		RemoveHandler tb.Unchecked, AddressOf UncheckedHandler
		RemoveHandler tb.Indeterminate, AddressOf IndeterminateHandler
	End Sub

	''' <summary>
	''' Unlike the load handler, the state handlers write the stored value even when it is Nothing.
	''' </summary>
	Private Shared Sub CheckedHandler(sender As Object, e As EventArgs)
		Dim tb = DirectCast(sender, ToggleButton)
		tb.Content = tb.GetValue(CheckedContentProperty)
	End Sub

	Private Shared Sub UncheckedHandler(sender As Object, e As EventArgs)
		Dim tb = DirectCast(sender, ToggleButton)
		tb.Content = tb.GetValue(UncheckedContentProperty)
	End Sub

	Private Shared Sub IndeterminateHandler(sender As Object, e As EventArgs)
		Dim tb = DirectCast(sender, ToggleButton)
		tb.Content = tb.GetValue(IndeterminateContentProperty)
	End Sub
End Class
End Namespace
