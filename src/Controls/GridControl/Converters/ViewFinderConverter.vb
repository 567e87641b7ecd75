' Multi-value converter that turns a content item id and a string-keyed view finder into the view
' that finder provides for that id.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data
Imports IxbeDor.Services.ViewFinder.Interfaces

Namespace Controls.GridControl.Converters
    Friend Class ViewFinderConverter
        Implements System.Windows.Data.IMultiValueConverter

        Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
            ' Values must arrive as the id first and the view finder second.
            Dim contentItemId = CType(values(0), String)
            Dim viewFinder = CType(values(1), IViewFinder(Of String))

            Return viewFinder.ProvideView(contentItemId)
        End Function

        Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
            ' Returns DependencyProperty.UnsetValue, which WPF takes as no value to write back to
            ' the source.
            Return New Object() {DependencyProperty.UnsetValue}
        End Function
    End Class
End Namespace
