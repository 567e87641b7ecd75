Imports System.Windows.Data
Imports System.Globalization

Namespace Converters
    ''' <summary>
    ''' This converter is used to convert an enumerated constant to its underlying Int32
    ''' value. It is unclear why this needs to be done, but it must be for the DataTrigger
    ''' Value property to work in the DataTile ControlTemplate.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class EnumToInt32Converter
        Implements IValueConverter

        ''' <summary>
        ''' An enum value is returned as its Integer value, e.g. the third member of a
        ''' default-numbered enum gives 2. Non-enum input gives Nothing; a null value throws.
        ''' </summary>
        Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
            If value.GetType().IsEnum = True Then
                Return CType(value, Integer)
            Else
                Return Nothing
            End If
        End Function
        Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function

    End Class
End Namespace
