' Attaches an ICommand to a Window and uses it only as a guard on closing. While the property is
' set, the Closing handler calls the command's CanExecute with a null parameter and cancels the
' close when it returns False. Execute is never called, and targets that are not windows are
' ignored.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input

Namespace MarkupExtensions
    Public Class WindowHelper

        Public Shared ReadOnly ClosingCommandProperty As DependencyProperty =
                             DependencyProperty.RegisterAttached("ClosingCommand",
                             GetType(ICommand), GetType(WindowHelper), New _
                             UIPropertyMetadata(AddressOf ClosingCommandChanged))

        Public Shared Function GetClosingCommand(ByVal element As DependencyObject) As ICommand
            Return CType(element.GetValue(ClosingCommandProperty), ICommand)
        End Function

        Public Shared Sub SetClosingCommand(ByVal element As DependencyObject, ByVal value As ICommand)
            element.SetValue(ClosingCommandProperty, value)
        End Sub

        Private Shared Sub ClosingCommandChanged(ByVal target As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
            Dim window As Window = TryCast(target, Window)
            If window Is Nothing Then Return

            ' Setting the property to Nothing unsubscribes the handler, so the window can close
            ' freely again.
            If e.NewValue IsNot Nothing Then
                AddHandler window.Closing, AddressOf ClosingHandler
            Else
                RemoveHandler window.Closing, AddressOf ClosingHandler
            End If
        End Sub

        Private Shared Sub ClosingHandler(ByVal sender As Object, ByVal e As CancelEventArgs)
            Dim window As Window = TryCast(sender, Window)

            ' The command is read at close time, so a later replacement takes effect without
            ' subscribing again.
            If window IsNot Nothing AndAlso Not DirectCast(window.GetValue(ClosingCommandProperty), ICommand).CanExecute(Nothing) Then
                e.Cancel = True
            End If
        End Sub
    End Class
End Namespace
