' Converts the integer icon number stored on searchables into the Icons enumeration for one-way
' WPF bindings.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Controls.SearchMenu.Converters
    Public Class IntegerToIconConverter
        Implements IValueConverter


#Region "Methods"


        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

            ' A null icon number produces Nothing for the binding target.
            If value Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(value, IxbeDor.Classes.Constants.Icons)
            End If
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' Converting back is unsupported, so a two-way binding that writes back throws.
            Throw New NotImplementedException()
        End Function

#End Region 'Methods
    End Class
End Namespace
