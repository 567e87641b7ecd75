' A multi-binding converter that yields True only when exactly two values are bound and both are
' the same object; converting back throws.
Imports System.Globalization
Imports System.Windows.Data

Namespace Controls.SearchableTree.Converters
    Friend Class ReferenceEqualityToBooleanConverter
        Implements IMultiValueConverter

        Public Function Convert(values As Object(), targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
            If values.Length <> 2 Then
                Return False
            End If
            ' Reference identity, so equal but distinct objects give False, while two Nothing
            ' values give True.
            Return values(0) Is values(1)
        End Function

        Public Function ConvertBack(value As Object, targetTypes As Type(), parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
            Throw New NotImplementedException
        End Function
    End Class
End Namespace
