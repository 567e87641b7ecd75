' Yields True only when the bound DataTileState is Maximized. It is one-way in practice, because
' ConvertBack returns Binding.DoNothing and target changes never reach the source.
Imports System.Windows.Data
Imports System.Globalization
Imports IxbeDor.Classes.Constants

Namespace Converters
    Public Class DataTileStateToBooleanConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object,
                                culture As CultureInfo) As Object Implements IValueConverter.Convert
            Return CType(value, DataTileState) = DataTileState.Maximized
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object,
                                    culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Return Binding.DoNothing
        End Function
    End Class
End Namespace
