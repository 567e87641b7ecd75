' A DevExpress grid drag helper that mirrors its IsDragging state into the IsDragged property of
' the owning GridColumnHeader when a drag starts or ends. Owners of any other type are left
' unchanged.
Imports System.Windows
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Grid

Namespace Controls.GridControl.Overrides
Friend Class GridDragDropElementHelper
    Inherits DevExpress.Xpf.Grid.Native.GridDragDropElementHelper

    Public Sub New(ByVal supportDragDrop As ISupportDragDropColumnHeader, Optional ByVal isRelativeMode As Boolean = True)
        MyBase.New(supportDragDrop, isRelativeMode)
    End Sub

    Protected Overrides Sub StartDragging(ByVal offset As Point, ByVal e As IndependentMouseEventArgs)
        ' The base runs first, so IsDragging already holds the new state when it is copied.
        MyBase.StartDragging(offset, e)

        If (TypeOf Me.SupportDragDrop Is GridColumnHeader) Then
            DirectCast(Me.SupportDragDrop, GridColumnHeader).IsDragged = Me.IsDragging
        End If

    End Sub

    Protected Overrides Sub EndDragging(ByVal e As IndependentMouseButtonEventArgs)
        MyBase.EndDragging(e)

        If (TypeOf Me.SupportDragDrop Is GridColumnHeader) Then
            DirectCast(Me.SupportDragDrop, GridColumnHeader).IsDragged = Me.IsDragging
        End If

    End Sub

End Class
End Namespace
