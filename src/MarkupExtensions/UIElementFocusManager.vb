' Pairs a controller object with a UIElement through an attached property and focuses that element
' whenever the controller raises its FocusEventHandler event. A shared dictionary maps each
' controller to its element, so GiveFocus can find the target from the event sender alone.
Imports System.Collections.Generic
Imports System.Windows

Namespace MarkupExtensions
    Public Class UIElementFocusManager

        Public Shared ReadOnly UIElementControllerProperty As DependencyProperty = DependencyProperty.RegisterAttached("UIElementController", GetType(Interfaces.IUIElementController), GetType(UIElementFocusManager), New FrameworkPropertyMetadata(Nothing, New PropertyChangedCallback(AddressOf OnUIElementControllerChanged)))

        ''' <summary>
        ''' Shared across all windows, it keeps a reference to each element until that element's
        ''' controller is cleared or replaced.
        ''' </summary>
        Private Shared ReadOnly elements As New Dictionary(Of Interfaces.IUIElementController, UIElement)()

        Public Shared Sub SetUIElementController(element As UIElement, value As Object)
            element.SetValue(UIElementControllerProperty, value)
        End Sub

        Public Shared Function GetUIElementController(element As UIElement) As Interfaces.IUIElementController
            Return CType(element.GetValue(UIElementControllerProperty), Interfaces.IUIElementController)
        End Function

        Private Shared Sub OnUIElementControllerChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim element = TryCast(d, UIElement)
            If element Is Nothing Then Throw New ArgumentNullException("d")

            ' Unregistering the old controller first lets one controller replace another on the
            ' same element.
            Dim controller = TryCast(e.OldValue, Interfaces.IUIElementController)
            If controller IsNot Nothing Then
                elements.Remove(controller)
                RemoveHandler controller.FocusEventHandler, AddressOf GiveFocus
            End If

            controller = TryCast(e.NewValue, Interfaces.IUIElementController)
            If controller IsNot Nothing Then
                ' Add throws if this controller is already attached to another element, so each
                ' controller drives exactly one element.
                elements.Add(controller, element)
                AddHandler controller.FocusEventHandler, AddressOf GiveFocus
            End If
        End Sub

        Private Shared Sub GiveFocus(sender As Object, e As RoutedEventArgs)
            Dim element As UIElement = Nothing
            If elements.TryGetValue(CType(sender, Interfaces.IUIElementController), element) Then
                element.Focus()
            Else
                Throw New ArgumentNullException("sender")
            End If
        End Sub
    End Class
End Namespace
