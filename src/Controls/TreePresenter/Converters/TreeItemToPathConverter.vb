' Turns a searchable tree item into its full path of headers, root first, joined by " : ".
Namespace Controls.TreePresenter.Converters
    Friend Class TreeItemToPathConverter : Implements Windows.Data.IValueConverter
        ''' <summary>
        ''' Unlike GenerateTitle, the root header is included. Nothing or a value that is not a tree
        ''' item gives an empty string. Example: C under B under R gives "R : B : C".
        ''' </summary>
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
            Dim item = TryCast(value, Controls.SearchableTree.Interfaces.ISearchableTreeItem)
            Dim parts As New Stack(Of String)()
            While item IsNot Nothing
                parts.Push(item.Header)
                item = item.Parent
            End While
            Return String.Join(" : ", parts)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
            ' Returning UnsetValue means a two-way binding writes nothing back to its source.
            Return System.Windows.DependencyProperty.UnsetValue
        End Function
    End Class
End Namespace
