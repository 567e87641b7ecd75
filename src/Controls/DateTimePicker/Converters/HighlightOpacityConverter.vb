' Makes a translucent copy of a brush's colour for highlighting. Red, green and blue are kept, and
' alpha is fixed at 102 out of 255, which is 40% opacity.
Imports System.Globalization
Imports System.Windows.Data
Imports System.Windows.Media

Namespace Controls.DateTimePicker.Converters
Friend Class HighlightOpacityConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' A value of another brush type makes CType throw, and Nothing makes the .Color access
        ' throw.
        Dim baseColor As Color = CType(value, SolidColorBrush).Color
        Return New SolidColorBrush(New Color() With {
            .R = baseColor.R,
            .G = baseColor.G,
            .B = baseColor.B,
            .A = 102
        })
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
