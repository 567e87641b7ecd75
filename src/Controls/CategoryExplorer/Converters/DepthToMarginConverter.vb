' Turns a TreeViewItem into a margin value according to how deeply it is nested. Ancestors are
' found with HelperFunctions.TryFindParent: an item with both a parent and a grandparent
' TreeViewItem gets 13, and anything else gets 5.
Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Data
Imports IxbeDor.Classes

Namespace Controls.CategoryExplorer.Converters
Public Class DepthToMarginConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim treeViewItem = TryCast(value, TreeViewItem)
        If Not treeViewItem Is Nothing Then
            Dim treeViewParent = HelperFunctions.TryFindParent(Of TreeViewItem)(treeViewItem, False)
            ' A top-level item fails the parent test, and a child of a top-level item fails the
            ' grandparent test; both fall through to 5.
            If Not treeViewParent Is Nothing AndAlso Not HelperFunctions.TryFindParent(Of TreeViewItem)(treeViewParent, False) Is Nothing Then
                Return 13
            End If
        End If

        ' This is also the result when the value is not a TreeViewItem.
        Return 5
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
End Namespace
