' Applies one arithmetic operation, chosen by the Type property, to a bound number and the
' binding's converter parameter, and always returns a Double; conversion back is not supported.
Imports System.Windows.Data
Imports System.Globalization
Imports IxbeDor.Converters.ArithmeticConverter

Namespace Converters
    Public Class ArithmeticConverter
        Implements IValueConverter

        Public Enum ArithmeticType
            Addition = 0
            Subtraction = 1
            Multiplication = 2
            Division = 3
        End Enum

        ''' <summary>
        ''' Defaults to Addition, the member with value 0. For example, with Subtraction, a value of
        ''' 10 and a parameter of "2", Convert returns 8.0.
        ''' </summary>
        Public Property Type As ArithmeticType

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            ' A missing value or parameter yields 0.0 instead of an error. The parameter is XAML
            ' text, so it is read in the invariant culture; the value in the binding's culture.
            If value Is Nothing OrElse parameter Is Nothing Then
                Return 0.0
            End If

            Select Case Me.Type
                Case ArithmeticType.Addition
                    Return System.Convert.ToDouble(value, culture) + System.Convert.ToDouble(parameter, CultureInfo.InvariantCulture)
                Case ArithmeticType.Subtraction
                    Return System.Convert.ToDouble(value, culture) - System.Convert.ToDouble(parameter, CultureInfo.InvariantCulture)
                Case ArithmeticType.Multiplication
                    Return System.Convert.ToDouble(value, culture) * System.Convert.ToDouble(parameter, CultureInfo.InvariantCulture)
                Case ArithmeticType.Division
                    ' Double division follows floating-point rules, so a parameter of "0" gives
                    ' positive or negative infinity, or NaN when the value is also 0, instead of
                    ' an exception.
                    Return System.Convert.ToDouble(value, culture) / System.Convert.ToDouble(parameter, CultureInfo.InvariantCulture)
                ' Reached only when Type holds a number outside the four named members.
                Case Else
                    Return 0.0
            End Select
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
