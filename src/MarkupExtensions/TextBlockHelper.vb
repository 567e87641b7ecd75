' Attached AutoToolTip property that trims a TextBlock with an ellipsis and shows the full text as
' a tooltip only while the text is wider than the block. Turning it on sets the trimming, measures
' once, and hooks SizeChanged, Loaded and Unloaded. The size handler measures again on every
' resize, and the load and unload handlers add and drop the size handler as the block leaves and
' re-enters the tree.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Namespace MarkupExtensions
Public Class TextBlockHelper
	Public Shared ReadOnly AutoToolTipProperty As DependencyProperty = DependencyProperty.RegisterAttached("AutoToolTip", GetType(Boolean), GetType(TextBlockHelper), New PropertyMetadata(False, New PropertyChangedCallback(AddressOf OnAutoToolTipChanged)))

	Public Shared Function GetAutoToolTip(dp As DependencyObject) As Boolean
		Return CBool(dp.GetValue(AutoToolTipProperty))
	End Function

	Public Shared Sub SetAutoToolTip(dp As DependencyObject, value As Boolean)
		dp.SetValue(AutoToolTipProperty, value)
	End Sub

	Private Shared Sub OnAutoToolTipChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
		' The target has to be a TextBlock, because DirectCast throws on any other type.
		Dim text As TextBlock = DirectCast(dp, TextBlock)
		If text IsNot Nothing Then
			If CBool(e.NewValue) Then
				text.TextTrimming = TextTrimming.CharacterEllipsis
				ComputeAutoToolTip(text)
				AddHandler text.SizeChanged, AddressOf TextBlock_SizeChanged
				AddHandler text.Loaded, AddressOf TextBlock_Loaded
				AddHandler text.Unloaded, AddressOf TextBlock_Unloaded
			Else
				' Turning the property off removes the handlers but leaves the trimming and any
				' tooltip settings already applied.
				RemoveHandler text.SizeChanged, AddressOf TextBlock_SizeChanged
				RemoveHandler text.Loaded, AddressOf TextBlock_Loaded
				RemoveHandler text.Unloaded, AddressOf TextBlock_Unloaded
			End If
		End If
	End Sub

	Private Shared Sub TextBlock_SizeChanged(sender As Object, e As SizeChangedEventArgs)
		ComputeAutoToolTip(DirectCast(sender, TextBlock))
	End Sub

	Private Shared Sub TextBlock_Loaded(sender As Object, e As EventArgs)
		' A reload attaches again what unloading dropped; removing first keeps one subscription.
		RemoveHandler DirectCast(sender, TextBlock).SizeChanged, AddressOf TextBlock_SizeChanged
		AddHandler DirectCast(sender, TextBlock).SizeChanged, AddressOf TextBlock_SizeChanged
		RemoveHandler DirectCast(sender, TextBlock).Unloaded, AddressOf TextBlock_Unloaded
		AddHandler DirectCast(sender, TextBlock).Unloaded, AddressOf TextBlock_Unloaded
	End Sub

	Private Shared Sub TextBlock_Unloaded(sender As Object, e As EventArgs)
		' Unloading drops both handlers; the load handler stays. The property value stays set.
		RemoveHandler DirectCast(sender, TextBlock).Unloaded, AddressOf TextBlock_Unloaded
		RemoveHandler DirectCast(sender, TextBlock).SizeChanged, AddressOf TextBlock_SizeChanged
	End Sub

	Private Shared Sub ComputeAutoToolTip(text As TextBlock)
		' The typeface is built from the block's own font settings, so the measured width matches
		' the rendered text.
		Dim ft As New Typeface(text.FontFamily, text.FontStyle, text.FontWeight, text.FontStretch)
		Dim ftext As New FormattedText(text.Text, CultureInfo.CurrentCulture, text.FlowDirection, ft, text.FontSize, text.Foreground)
		' Measures the whole text against the rendered width.
		If ftext.Width > text.ActualWidth Then
			' Example: text measuring 120 wide in a block 80 wide gets the tooltip. At 80 or less
			' the tooltip is disabled, but its text stays set.
			ToolTipService.SetToolTip(text, text.Text)
			ToolTipService.SetIsEnabled(text, True)
		Else
			ToolTipService.SetIsEnabled(text, False)
		End If
	End Sub
End Class
End Namespace
