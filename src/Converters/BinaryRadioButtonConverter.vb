' Binds a group of radio buttons to one source value; each button is checked when that value
' equals its converter parameter.
Imports System.Windows.Data
Imports System.Globalization

Namespace Converters
    Public Class BinaryRadioButtonConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object,
                                culture As CultureInfo) As Object Implements IValueConverter.Convert
            Return value.Equals(parameter)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
                                    culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' Unchecking returns Binding.DoNothing, so the button losing its check doesn't
            ' overwrite the value the newly checked button wrote.
            Dim IsChecked As Boolean = value.Equals(True)
            Return If(IsChecked, parameter, Binding.DoNothing)
        End Function
    End Class
End Namespace
