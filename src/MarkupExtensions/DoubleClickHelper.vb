Imports System.Windows
Imports System.Windows.Input

Namespace MarkupExtensions
    ''' <summary>
    ''' Lets markup attach a command and a parameter to any element so that a left double-click runs
    ''' the command. When the command value changes, its callback drops any earlier mouse handler on
    ''' that element and adds a new one only if the new command is not Nothing. On each left press,
    ''' that handler runs the command once the click count reaches two. It passes whatever parameter
    ''' is stored on the element at that moment, so the command and the parameter can be set in
    ''' either order.
    ''' </summary>
    Public Class DoubleClickHelper : Inherits UIElement

        ''' <summary>
        ''' Both properties default to Nothing. Setting the command on an element makes a left
        ''' double-click of that element run it with the parameter.
        ''' </summary>
        Public Shared ReadOnly DoubleClickCommandProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("DoubleClickCommand",
                                                GetType(ICommand),
                                                GetType(DoubleClickHelper),
                                                New PropertyMetadata(Nothing, AddressOf OnDoubleClickCommandChanged))

        ''' <summary>
        ''' This property has no change callback, so changing the parameter never touches the
        ''' handlers.
        ''' </summary>
        Public Shared ReadOnly DoubleClickCommandParameterProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("DoubleClickCommandParameter",
                                                GetType(Object),
                                                GetType(DoubleClickHelper),
                                                New PropertyMetadata(Nothing))

        ''' <summary>
        ''' A Nothing target throws ArgumentNullException in every accessor.
        ''' </summary>
        Public Shared Function GetDoubleClickCommand(ByVal dp As DependencyObject) As ICommand
            If dp Is Nothing Then
                Throw New ArgumentNullException("dp")
            End If

            Return CType(dp.GetValue(DoubleClickCommandProperty), ICommand)
        End Function

        ''' <summary>
        ''' Returns the stored parameter, or Nothing when none was set.
        ''' </summary>
        Public Shared Function GetDoubleClickCommandParameterProperty(ByVal dp As DependencyObject) As Object
            If dp Is Nothing Then
                Throw New ArgumentNullException("dp")
            End If

            Return dp.GetValue(DoubleClickCommandParameterProperty)
        End Function

        Public Shared Sub SetDoubleClickCommand(ByVal dp As DependencyObject, ByVal value As ICommand)
            If dp Is Nothing Then
                Throw New ArgumentNullException("dp")
            End If

            dp.SetValue(DoubleClickCommandProperty, value)
        End Sub

        Public Shared Sub SetDoubleClickCommandParameter(ByVal dp As DependencyObject, ByVal value As Object)
            If dp Is Nothing Then
                Throw New ArgumentNullException("dp")
            End If

            dp.SetValue(DoubleClickCommandParameterProperty, value)
        End Sub

        Private Shared Sub OnDoubleClickCommandChanged(ByVal dp As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
            ' A target that is a DependencyObject but not a UIElement keeps the value but never
            ' gets a handler.
            Dim element = TryCast(dp, UIElement)
            If element Is Nothing Then Return
            ' Removing first keeps at most one subscription per element. If command A is replaced
            ' by B, one double-click runs B once, not twice. Removing a handler that was never
            ' added does nothing.
            RemoveHandler element.PreviewMouseLeftButtonDown, AddressOf Element_PreviewMouseLeftButtonDown
            If e.NewValue IsNot Nothing Then AddHandler element.PreviewMouseLeftButtonDown, AddressOf Element_PreviewMouseLeftButtonDown
        End Sub

        Private Shared Sub Element_PreviewMouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
            ' A triple click reports a count of 3, so it does not run the command a second time.
            ' Sender is the element the handler was added to, so its own command and parameter are
            ' read.
            If e.ClickCount = 2 Then GetDoubleClickCommand(sender).Execute(GetDoubleClickCommandParameterProperty(sender))
        End Sub

    End Class
End Namespace
