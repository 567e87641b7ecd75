' Turns an available width into a tree column width by subtracting a fixed 240, without going
' below MinWidth.
Namespace Controls.TreePresenter.Converters
    Friend Class TreeColumnWidthConverter : Implements Windows.Data.IValueConverter
        ''' <summary>
        ''' Defaults to 0 when it is not set in XAML.
        ''' </summary>
        Public Property MinWidth As Double


        ''' <summary>
        ''' value must be a boxed Double, or the DirectCast throws. Example: 600 gives 360, and 300
        ''' with MinWidth 100 gives Max(100, 60) = 100.
        ''' </summary>
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
            'Subtract the expander pane width
            Return Math.Max(MinWidth, DirectCast(value, Double) - 240.0)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
