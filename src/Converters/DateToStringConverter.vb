' Formats a bound Date as text, using the converter parameter as a standard or custom format
' string when one is given. Null or non-Date values show DefaultDisplayString, and the culture
' argument is ignored, so formatting follows the current thread culture.
Imports System.Windows.Data
Imports System.Globalization

Namespace Converters
    Public Class DateToStringConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object,
                                culture As CultureInfo) As Object Implements IValueConverter.Convert
            If value Is Nothing OrElse TypeOf value IsNot Date Then
                Return DefaultDisplayString
            ElseIf parameter IsNot Nothing Then
                Return CType(value, Date).ToString(parameter.ToString)
            Else
                Return CType(value, Date).ToString
            End If
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
                                    culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
