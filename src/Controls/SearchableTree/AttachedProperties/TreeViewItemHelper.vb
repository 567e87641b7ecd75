' An attached Boolean property that, when switched to true on a tree item container whose data
' context is a searchable tree item allowing focus, scrolls that container into view and then
' clears the item's focus permission. Any exception in the handler is written to the event log
' instead of propagating.
Imports System.Windows
Imports System.Windows.Controls
Imports IxbeDor.Controls.SearchableTree.Interfaces

Namespace Controls.SearchableTree.AttachedProperties
    Public Class TreeViewItemHelper
        Public Shared ReadOnly ScrollItemToCenterProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("ScrollItemToCenter",
                GetType(Boolean),
                GetType(TreeViewItemHelper),
                New PropertyMetadata(False, AddressOf OnScrollItemToCenter))

        Public Shared Function GetScrollItemToCenter(ByVal dp As DependencyObject) As Boolean
            Return DirectCast(dp.GetValue(ScrollItemToCenterProperty), Boolean)
        End Function

        Public Shared Sub SetScrollItemToCenter(ByVal dp As DependencyObject, ByVal value As Boolean)
            dp.SetValue(ScrollItemToCenterProperty, value)
        End Sub

        ''' <summary>
        ''' WPF calls this only when the value changes, so the property must return to false before
        ''' another true can trigger a scroll.
        ''' </summary>
        Private Shared Sub OnScrollItemToCenter(ByVal dp As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
            Try
                If Convert.ToBoolean(e.NewValue) Then

                    Dim item As TreeViewItem = TryCast(dp, TreeViewItem)
                    If item Is Nothing OrElse item.DataContext Is Nothing OrElse Not TypeOf item.DataContext Is ISearchableTreeItem Then
                        Return
                    End If
                    Dim treeItem As ISearchableTreeItem = TryCast(item.DataContext, ISearchableTreeItem)
                    ' Clearing AllowFocus consumes the request; a later true value scrolls this
                    ' item only if AllowFocus is set again.
                    If treeItem IsNot Nothing AndAlso treeItem.AllowFocus Then
                        item.BringIntoView()
                        treeItem.AllowFocus = False
                    End If
                End If
            Catch ex As Exception
                EventLog.WriteEntry("IxbeDor",
                                    "Error in OnScrollItemToCenter. Message: " & ex.Message)
            End Try
        End Sub
    End Class
End Namespace
