' Value converter that wraps a collection of context menu items in a new ContextMenu for binding.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports IxbeDor.Interfaces

Namespace Controls.GridControl.Converters
    Friend Class ContextMenuConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            ' Any other value, including Nothing, becomes Nothing through TryCast, giving a menu
            ' with no items.
            Dim itemCollection = TryCast(value, IEnumerable(Of IContextMenuItem))
            ' A new ContextMenu is built on every conversion, so menus are never shared between
            ' targets.
            Return New ContextMenu() With {.ItemsSource = itemCollection}
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
