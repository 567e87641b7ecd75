' A TreeView subclass that, on a right mouse button press, selects and focuses the item under the
' pointer and records that item's parent item in CurrentParent.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls
Imports IxbeDor.Classes

Namespace Controls
    <Obsolete>
    Public Class ExtendedTreeView
        Inherits TreeView

        Public Property CurrentParent() As TreeViewItem
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub RightClickHandler(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseRightButtonDown
            Dim obj = HelperFunctions.TryFindParent(Of TreeViewItem)(e.OriginalSource, True)
            If obj IsNot Nothing Then
                ' Top-level items are owned directly by the TreeView, so the cast yields Nothing
                ' for them.
                Me.CurrentParent = TryCast(ItemsControl.ItemsControlFromItemContainer(obj), TreeViewItem)
                obj.IsSelected = True
                obj.Focus()
                e.Handled = True
            End If
        End Sub
    End Class
End Namespace
