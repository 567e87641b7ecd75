' Subclasses the WPF tree view and item so that every container generated, at each nesting level,
' is this item type, which selects itself whenever it receives focus. Both classes create their
' own item type and accept existing items as their own containers.
Imports System.Windows
Imports IxbeDor.Interfaces
Imports IxbeDor.Controls.SearchableTree.Interfaces

Namespace Controls.SearchableTree.Overrides
    Public Class TreeView
        Inherits System.Windows.Controls.TreeView

        Protected Overrides Function GetContainerForItemOverride() As DependencyObject
            Return New TreeViewItem
        End Function

        Protected Overrides Function IsItemItsOwnContainerOverride(ByVal item As Object) As Boolean
            Return TypeOf item Is TreeViewItem
        End Function
    End Class

    Public Class TreeViewItem
        Inherits System.Windows.Controls.TreeViewItem

        Protected Overrides Sub OnGotFocus(ByVal e As RoutedEventArgs)
            IsSelected = True
            ' IsSelected is set before the same focus event arguments are raised again on this
            ' item; the base OnGotFocus is not called.
            Me.RaiseEvent(e)
        End Sub

        ''' <summary>
        ''' Returning this subclass for children keeps focus selection working in nested levels, not
        ''' just at the root.
        ''' </summary>
        Protected Overrides Function GetContainerForItemOverride() As DependencyObject
            Return New TreeViewItem
        End Function

        Protected Overrides Function IsItemItsOwnContainerOverride(ByVal item As Object) As Boolean
            Return TypeOf item Is TreeViewItem
        End Function
    End Class
End Namespace
