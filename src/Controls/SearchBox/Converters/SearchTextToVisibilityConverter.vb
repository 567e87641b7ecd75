' Maps the bound search text to Visible when it holds any character and to Hidden otherwise.
Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization

Namespace Controls.SearchBox.Converters
    Friend Class SearchTextToVisibilityConverter : Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            ' Hidden, unlike Collapsed, keeps the element's layout space. DirectCast throws on a
            ' non-string value, while Nothing gives Hidden.
            Return If(Not String.IsNullOrEmpty(DirectCast(value, String)), Visibility.Visible, Visibility.Hidden)
        End Function
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
