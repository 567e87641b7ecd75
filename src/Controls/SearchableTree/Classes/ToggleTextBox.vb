' Text box that starts read-only and raises a direct routed IsReadOnlyChanged event each time its
' IsReadOnly value changes, exposed as an ordinary VB event for handlers.
Imports System.Windows
Imports System.Windows.Controls

Namespace Controls.SearchableTree.Classes
Friend Class ToggleTextBox
    Inherits TextBox

    ''' <summary>
    ''' The metadata override applies to this type only, giving a default of True instead of the
    ''' TextBox default plus the callback that raises the event.
    ''' </summary>
    Shared Sub New()
        TextBox.IsReadOnlyProperty.OverrideMetadata(GetType(ToggleTextBox),
                                                    New FrameworkPropertyMetadata(True,
                                                                                  New PropertyChangedCallback(AddressOf OnIsReadOnlyChanged)))
    End Sub

    ''' <summary>
    ''' With direct routing only handlers on this element run; the event carries no new value, so
    ''' handlers read IsReadOnly.
    ''' </summary>
    Public Shared ReadOnly IsReadOnlyChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("IsReadOnlyChanged",
                                                                                                    RoutingStrategy.Direct,
                                                                                                    GetType(RoutedEventHandler),
                                                                                                    GetType(ToggleTextBox))
    Private Shared Sub OnIsReadOnlyChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(dp, ToggleTextBox).RaiseEvent(New RoutedEventArgs(IsReadOnlyChangedEvent))
    End Sub

    Public Custom Event IsReadOnlyChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(IsReadOnlyChangedEvent, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(IsReadOnlyChangedEvent, value)
        End RemoveHandler

        RaiseEvent(sender As Object, args As RoutedEventArgs)
            ' Arguments passed to RaiseEvent are ignored and fresh args are built.
            Me.RaiseEvent(New RoutedEventArgs(IsReadOnlyChangedEvent))
        End RaiseEvent
    End Event

End Class
End Namespace
