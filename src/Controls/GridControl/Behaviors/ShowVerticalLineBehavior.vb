' Attaches to an element inside a grid and, while that element holds mouse capture, sets a Boolean
' attached flag on the grid column under it. Capture starting sets the flag to True, and capture
' ending sets it back to False. The flag is written to the column, not to the element, so anything
' reading it sees the column's state. Elements outside a TableView, or not over a column, are left
' untouched.
Imports System.Windows
Imports System.Windows.Input
Imports DevExpress.Mvvm.UI.Interactivity
Imports DevExpress.Xpf.Grid

Namespace Controls.GridControl.Behaviors
Friend Class ShowVerticalLineBehavior
    Inherits Behavior(Of FrameworkElement)

    ''' <summary>
    ''' Defaults to False, so a column shows as "off" until a capture sets it.
    ''' </summary>
    Public Shared ReadOnly ShowVerticalLineProperty As DependencyProperty = _
        DependencyProperty.RegisterAttached("ShowVerticalLine", _
                                            GetType(Boolean),
                                            GetType(ShowVerticalLineBehavior),
                                            New PropertyMetadata(False))

    Public Shared Function GetShowVerticalLine(ByVal dp As DependencyObject) As Boolean
        Return CBool(dp.GetValue(ShowVerticalLineProperty))
    End Function

    Public Shared Sub SetShowVerticalLine(ByVal dp As DependencyObject,
                                          ByVal value As Boolean)
        dp.SetValue(ShowVerticalLineProperty, value)
    End Sub

    Protected Overrides Sub OnAttached()
        MyBase.OnAttached()
        ' Both handlers are removed again in OnDetaching, so a detached behavior no longer writes
        ' to columns.
        AddHandler AssociatedObject.GotMouseCapture, AddressOf AssociatedObject_GotMouseCapture
        AddHandler AssociatedObject.LostMouseCapture, AddressOf AssociatedObject_LostMouseCapture
    End Sub

    Protected Overrides Sub OnDetaching()
        MyBase.OnDetaching()
        RemoveHandler AssociatedObject.GotMouseCapture, AddressOf AssociatedObject_GotMouseCapture
        RemoveHandler AssociatedObject.LostMouseCapture, AddressOf AssociatedObject_LostMouseCapture
    End Sub

    Private Sub AssociatedObject_GotMouseCapture(ByVal sender As Object, ByVal e As MouseEventArgs)
        UpdateShowVerticalLines(True)
    End Sub

    Private Sub AssociatedObject_LostMouseCapture(ByVal sender As Object, ByVal e As MouseEventArgs)
        UpdateShowVerticalLines(False)
    End Sub

    ''' <summary>
    ''' The hit test uses the associated element itself, not the mouse position, so the column is
    ''' whichever one contains the element. The shared update handles both capture start (True) and
    ''' capture end (False).
    ''' </summary>
    Private Sub UpdateShowVerticalLines(ByVal value As Boolean)
        Dim view As TableView = TryCast(DataControlBase.GetActiveView(AssociatedObject), TableView)

        If view IsNot Nothing Then
            Dim hi = view.CalcHitInfo(AssociatedObject)
            If hi.Column IsNot Nothing Then
                SetShowVerticalLine(hi.Column, value)
            End If
        End If
    End Sub
End Class
End Namespace
