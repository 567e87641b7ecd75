' Builds a Thickness whose left edge comes from a bound number, with top, right and bottom left at
' zero.
Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization

Namespace Converters
    Public Class DoubleToLeftMarginConverter
        Implements IValueConverter

        ''' <summary>
        ''' Converts a double into a thickness with a left margin
        ''' </summary>
        Public Function Convert(value As Object, targetType As System.Type, parameter As Object, _
                culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
            ' Any input that fails these type and HasValue checks, null included, falls back to a
            ' left margin of 10; otherwise the number itself becomes the left margin.
            If value Is Nothing OrElse TypeOf value IsNot Double OrElse
                    TypeOf value IsNot Double? OrElse Not CType(value, Double?).HasValue Then
                Return New Thickness(10.0, 0.0, 0.0, 0.0)
            Else
                Return New Thickness(CDbl(value), 0.0, 0.0, 0.0)
            End If
        End Function

        Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, _
                culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
            Return Nothing
        End Function
    End Class
End Namespace
