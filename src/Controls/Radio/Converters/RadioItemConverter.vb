' Gives a radio item's display text for bindings: its Value, or its Key when Value is Nothing, and
' an empty string when there is no item.
Imports System.Windows.Data

Namespace Controls.Radio.Converters

	Friend Class RadioItemConverter
		Implements IValueConverter

		Public Function Convert(ByVal value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
			Dim item As RadioItem

			item = CType(value, RadioItem)

			If value Is Nothing Then
				Return (String.Empty)
			Else
				If item.Value Is Nothing Then
					Return (item.Key)
				Else
					Return (item.Value)
				End If
			End If
		End Function

		Public Function ConvertBack(ByVal value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
			' Only source-to-target bindings work; a binding that writes back to the source throws
			' here.
			Throw New NotImplementedException
		End Function
	End Class

End Namespace
