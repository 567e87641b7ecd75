' Decides whether the search box's hint text shows: it is visible while the bound text is missing
' or empty, and collapsed once the text holds any character.
Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization

Namespace Controls.SearchBox.Converters
    Friend Class HintTextVisibilityConverter : Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            ' TryCast gives Nothing for a non-string value, so 5 and Nothing both yield Visible,
            ' while "a" yields Collapsed.
            Dim searchText = TryCast(value, String)
            If searchText IsNot Nothing AndAlso Not String.IsNullOrEmpty(searchText) Then
                Return Visibility.Collapsed
            Else
                Return Visibility.Visible
            End If
        End Function
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
