Namespace AttachedProperties
    ''' <summary>
    ''' Marks a TreeViewItem that a dragged item hovers over: the line above it shows when the item
    ''' would land above, the line below it when the item would land below.
    ''' </summary>
    Public Class TreeViewItemHelper
        Public Shared ReadOnly IsTopDragIndicatorVisibleProperty As DependencyProperty = DependencyProperty.RegisterAttached("IsTopDragIndicatorVisible", GetType(Boolean), GetType(TreeViewItemHelper), New PropertyMetadata(False))

        Public Shared Function GetIsTopDragIndicatorVisible(dp As DependencyObject) As Boolean
            Return CBool(dp.GetValue(IsTopDragIndicatorVisibleProperty))
        End Function

        Public Shared Sub SetIsTopDragIndicatorVisible(dp As DependencyObject, value As Boolean)
            dp.SetValue(IsTopDragIndicatorVisibleProperty, value)
        End Sub

        Public Shared ReadOnly IsBottomDragIndicatorVisibleProperty As DependencyProperty = DependencyProperty.RegisterAttached("IsBottomDragIndicatorVisible", GetType(Boolean), GetType(TreeViewItemHelper), New PropertyMetadata(False))

        Public Shared Function GetIsBottomDragIndicatorVisible(dp As DependencyObject) As Boolean
            Return CBool(dp.GetValue(IsBottomDragIndicatorVisibleProperty))
        End Function

        Public Shared Sub SetIsBottomDragIndicatorVisible(dp As DependencyObject, value As Boolean)
            dp.SetValue(IsBottomDragIndicatorVisibleProperty, value)
        End Sub
    End Class
End Namespace
