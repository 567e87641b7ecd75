' Multi-value converter that works out the width left for a filter field after a check box and
' fixed-width columns take their share.
Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace Controls.GridControl.Converters
    Friend Class FilterWidthConverter
        Implements IMultiValueConverter

        ''' <summary>
        ''' Expects the available width, a ColumnDefinitionCollection and a CheckBox as values 0, 1
        ''' and 2, in that order.
        ''' </summary>
        Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
            Dim remainingWidth As Double

            remainingWidth = DirectCast(values(0), Double)
            Dim columns = CType(values(1), ColumnDefinitionCollection)
            Dim checkBox = CType(values(2), CheckBox)
            remainingWidth -= checkBox.ActualWidth

            ' Only absolute widths count; star and auto columns are skipped. Example: 500
            ' available, check box 20, columns of 100 and 1* gives 380. The result can go below
            ' zero.
            For Each item In columns
                If item.Width.IsAbsolute Then
                    remainingWidth -= item.Width.Value
                End If
            Next
            Return remainingWidth
        End Function

        Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
