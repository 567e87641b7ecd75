' Turns an object whose runtime type is exactly ContentControl into its ToString text without the
' first 40 characters. Null, subclasses and every other type pass through unchanged, and
' conversion back is unsupported.
Imports System.Globalization

Namespace Converters
    Public Class ContentControlToStringConverter
        Implements System.Windows.Data.IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
            If value IsNot Nothing AndAlso value.GetType = GetType(System.Windows.Controls.ContentControl) Then
                Return value.ToString.Remove(0, 40)
            Else
                Return value
            End If
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
