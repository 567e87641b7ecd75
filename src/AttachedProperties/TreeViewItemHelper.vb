Namespace AttachedProperties
    ''' <summary>
    ''' Marks a TreeViewItem that a dragged item hovers over: the line above it shows when the item
    ''' would land above, the line below it when the item would land below.
    ''' </summary>
    Public Class TreeViewItemHelper
        Public Shared ReadOnly IsTopDragIndicatorVisibleProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("IsTopDragIndicatorVisible",
                GetType(Boolean),
                GetType(TreeViewItemHelper),
                New PropertyMetadata(False))

        Public Shared Function GetIsTopDragIndicatorVisible(ByVal dp As DependencyObject) As Boolean
            Return DirectCast(dp.GetValue(IsTopDragIndicatorVisibleProperty), Boolean)
        End Function

        Public Shared Sub SetIsTopDragIndicatorVisible(ByVal dp As DependencyObject, ByVal value As Boolean)
            dp.SetValue(IsTopDragIndicatorVisibleProperty, value)
        End Sub

        Public Shared ReadOnly IsBottomDragIndicatorVisibleProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("IsBottomDragIndicatorVisible",
                GetType(Boolean),
                GetType(TreeViewItemHelper),
                New PropertyMetadata(False))

        Public Shared Function GetIsBottomDragIndicatorVisible(ByVal dp As DependencyObject) As Boolean
            Return DirectCast(dp.GetValue(IsBottomDragIndicatorVisibleProperty), Boolean)
        End Function

        Public Shared Sub SetIsBottomDragIndicatorVisible(ByVal dp As DependencyObject, ByVal value As Boolean)
            dp.SetValue(IsBottomDragIndicatorVisibleProperty, value)
        End Sub
    End Class
End Namespace
