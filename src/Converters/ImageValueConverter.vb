Imports System.Globalization

Namespace Converters
    ''' <summary>
    ''' Turns an icon provider Guid and an icon value into that icon's image, looked up in the
    ''' IconService as IconExtension does. Nothing where the service holds no such icon.
    ''' </summary>
    Public Class ImageValueConverter
        Implements IMultiValueConverter

        Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
            If TypeOf values(0) IsNot Guid OrElse TypeOf values(1) IsNot Integer Then
                Return Nothing
            End If
            Dim icons = Services.IconService.IconService.Instance.Icons
            Dim providerGuid = DirectCast(values(0), Guid)
            Dim key = DirectCast(values(1), Integer)
            Return If(icons.ContainsKey(providerGuid) AndAlso icons(providerGuid).ContainsKey(key), icons(providerGuid)(key).Image, Nothing)
        End Function

        Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
