' A combo box for the picker whose drop-down never opens. The mouse wheel and the Up and Down keys
' step through the items instead. Each step moves one index and is clamped to the first and last
' item.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input


Namespace Controls.DateTimePicker.Overrides
Friend Class ComboBox
    Inherits System.Windows.Controls.ComboBox
    Shared Sub New()
        ' The coerce callback always returns False, so IsDropDownOpen stays False whatever sets
        ' it; the change callback does nothing.
        IsDropDownOpenProperty.OverrideMetadata(GetType(ComboBox), New FrameworkPropertyMetadata(
                                                False, New PropertyChangedCallback(Sub(d, e)
                                                                                   End Sub), New CoerceValueCallback(Function(d, o)
                                                                                                                              Return False
    End Function)))
    End Sub

    Protected Overrides Sub OnPreviewMouseWheel(e As System.Windows.Input.MouseWheelEventArgs)
        ' Wheel down (negative Delta) moves to the previous item and wheel up to the next; at
        ' index 0, wheel down stays at 0.
        If e.Delta < 0 Then
            Me.SelectedIndex = Math.Max(0, Me.SelectedIndex - 1)
        Else
            ' With no selection (index -1), wheel up selects index 0. With no items, Min gives -1,
            ' so nothing is selected.
            Me.SelectedIndex = Math.Min(Me.Items.Count - 1, Me.SelectedIndex + 1)
        End If
        ' Marking the event handled keeps the wheel from also being acted on by ancestor handlers,
        ' such as a surrounding scroll viewer.
        e.Handled = True
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        ' Down steps back and Up steps forward, matching the wheel. Every other key goes to the
        ' base ComboBox handling.
        If e.Key = Key.Down Then
            Me.SelectedIndex = Math.Max(0, Me.SelectedIndex - 1)
            e.Handled = True
        ElseIf e.Key = Key.Up Then
            Me.SelectedIndex = Math.Min(Me.Items.Count - 1, Me.SelectedIndex + 1)
            e.Handled = True
        Else
            MyBase.OnKeyDown(e)
        End If
    End Sub
End Class
End Namespace
