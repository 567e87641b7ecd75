Imports System.Globalization

Namespace Converters
    ''' <summary>
    ''' Gives TrueValue for a True Boolean and FalseValue for anything else.
    ''' </summary>
    Public Class BooleanToValuesConverter(Of T)
        Implements IValueConverter

        ''' <summary>
        ''' Both values keep T's default until they are set.
        ''' </summary>
        Public Property TrueValue As T
        Public Property FalseValue As T

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            ' Only a boxed Boolean True gives TrueValue: Nothing, False or the string "True" all
            ' give FalseValue.
            Return If(TypeOf value Is Boolean AndAlso CBool(value), TrueValue, FalseValue)
        End Function

        ''' <summary>
        ''' One-way only, since converting back throws.
        ''' </summary>
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
