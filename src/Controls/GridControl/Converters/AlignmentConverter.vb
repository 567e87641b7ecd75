' Value converter that hands a horizontal alignment value through as an
' EditSettingsHorizontalAlignment.
Imports System.Windows.Data
Imports DevExpress.Xpf.Editors.Settings

Namespace Controls.GridControl.Converters
    Friend Class AlignmentConverter
        Implements System.Windows.Data.IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
            ' DirectCast requires the boxed value to be that enum type and returns it unchanged.
            Return DirectCast(value, EditSettingsHorizontalAlignment)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
            ' One-way only; binding back throws.
            Throw New NotImplementedException()
        End Function
    End Class

End Namespace
