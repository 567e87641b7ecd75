' Gives a TreeView an attached index that selects the item at that position in a flattened
' sequence of its items. A change made before the tree is loaded is deferred to a one-shot Loaded
' handler, which reads whatever index is current at that time.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls

Namespace MarkupExtensions
    Public Class TreeViewHelper
        Inherits TreeView
        Public Shared ReadOnly SelectedIndexProperty As DependencyProperty = DependencyProperty.RegisterAttached("SelectedIndex", GetType(Object),
    GetType(TreeViewHelper), New PropertyMetadata(AddressOf OnSelectedIndexChanged))

        Public Shared Function GetSelectedIndex(dp As DependencyObject) As Object
            Return dp.GetValue(SelectedIndexProperty)
        End Function

        Public Shared Sub SetSelectedIndex(dp As DependencyObject, value As Object)
            dp.SetValue(SelectedIndexProperty, value)
        End Sub

        ''' <summary>
        ''' Concatenates the Flatten results of each top-level item in order, so the index counts
        ''' across all levels rather than only the roots.
        ''' </summary>
        Private Shared Function Flattened(tree As TreeView) As IEnumerable(Of TreeViewItem)
            Dim items As IEnumerable(Of TreeViewItem) = New List(Of TreeViewItem)()
            For Each item As TreeViewItem In tree.Items
                items = items.Concat(item.Flatten().Cast(Of TreeViewItem)())
            Next
            Return items
        End Function

        Private Shared Sub OnSelectedIndexChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
            If e.NewValue Is Nothing Then Return
            ' the reason for this check is that for whatever reason the selected index won't be
            ' registered in the end. that doesn't happen if everything is loaded from the start.
            Dim tree = DirectCast(dp, TreeView)

            ' Removing the handler before adding it keeps at most one pending handler, even when
            ' the index changes several times before load.
            If Not tree.IsLoaded Then
                RemoveHandler tree.Loaded, AddressOf TreeViewLoadedHandler
                AddHandler tree.Loaded, AddressOf TreeViewLoadedHandler
            Else
                Dim items = Flattened(tree)
                Dim index = DirectCast(e.NewValue, Integer)
                items.ElementAt(index).IsSelected = True
            End If
        End Sub

        Private Shared Sub TreeViewLoadedHandler(sender As Object, e As EventArgs)
            Dim tree = DirectCast(sender, TreeView)
            Dim items = Flattened(tree)
            ' Convert.ToInt32 accepts any convertible value here, unlike the DirectCast in the
            ' loaded branch, which needs a boxed Integer. ElementAt throws when the index is past
            ' the end of the flattened items.
            Dim index = Convert.ToInt32(GetSelectedIndex(tree))
            items.ElementAt(index).IsSelected = True
            RemoveHandler tree.Loaded, AddressOf TreeViewLoadedHandler
        End Sub
    End Class
End Namespace
