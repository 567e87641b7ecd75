' Formats a bound TimeSpan as text, using the converter parameter as the format string when one is
' given and DefaultDisplayString for null or non-TimeSpan values.
Imports System.Windows.Data
Imports System.Globalization

Namespace Converters
    Public Class TimespanToFormattedStringConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object,
                                culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing OrElse TypeOf value IsNot TimeSpan Then
                Return DefaultDisplayString
            ElseIf parameter IsNot Nothing Then
                ' Custom TimeSpan formats need escaped separators, as in hh\:mm, and an invalid
                ' format makes TimeSpan.ToString throw a FormatException.
                Return CType(value, TimeSpan).ToString(parameter.ToString)
            Else
                Return CType(value, TimeSpan).ToString
            End If
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
                                    culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
