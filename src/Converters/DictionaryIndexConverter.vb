' Picks one key or value out of a string-to-string dictionary by position, with Mode choosing keys
' or values and the converter parameter giving the position as integer text. A value that isn't
' such a dictionary, or a parameter that doesn't parse as an integer, yields Nothing.
Imports System.Windows.Data
Imports System.Globalization

Namespace Converters
    ''' <summary>
    ''' Used to convert a Dictionary to a value in the specifed index in parameter
    ''' </summary>
    ''' <remarks></remarks>
    Public Class DictionaryIndexConverter
        Implements IValueConverter
        Public Enum IndexMode
            Key
            Value
        End Enum

        ''' <summary>
        ''' Defaults to Key, the enum's first member. With Mode set to Value and a parameter of "1",
        ''' the result is the second value in the dictionary's enumeration order.
        ''' </summary>
        Public Property Mode As IndexMode

        Public Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
            If value IsNot Nothing Then
                Dim dictionary As IDictionary(Of String, String)
                Dim index As Integer
                dictionary = TryCast(value, IDictionary(Of String, String))
                If dictionary IsNot Nothing AndAlso Integer.TryParse(parameter.ToString, index) Then
                    If Mode = IndexMode.Key Then
                        Return dictionary.Keys(index)
                    Else
                        Return dictionary.Values(index)
                    End If
                End If
            End If
            Return Nothing
        End Function

        Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
