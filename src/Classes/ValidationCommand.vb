' Wraps another command so that it runs only when a validator function accepts the parameter,
' while availability and permissions come from the wrapped command.
Imports IxbeDor.Interfaces

Namespace Classes
    Public Class ValidationCommand
        Inherits CommandBase

        Public Sub New(validator As Func(Of Object, Boolean), command As System.Windows.Input.ICommand)

            If command Is Nothing Then Throw New ArgumentNullException(NameOf(command))
            If validator Is Nothing Then Throw New ArgumentNullException("confirmation")

            _command = command
            _confirmation = validator
        End Sub

        Private ReadOnly _command As System.Windows.Input.ICommand

        Private ReadOnly _confirmation As Func(Of Object, Boolean)

        Public Overrides ReadOnly Property MayExecuteChanges As Boolean
            Get
                ' Forwards when the wrapped command implements IPermissionCommand; otherwise
                ' permissions are reported as unchanging.
                If TypeOf _command Is Interfaces.IPermissionCommand Then
                    Return DirectCast(_command, Interfaces.IPermissionCommand).MayExecuteChanges
                End If
                Return False
            End Get
        End Property

        Public Overrides Sub Execute(parameter As Object)
            ' The validator runs on every Execute, and a False result skips the wrapped command
            ' silently.
            If _confirmation(parameter) Then _command.Execute(parameter)
        End Sub

        Public Overrides Function CanExecute(parameter As Object) As Boolean
            ' The validator is ignored here, so a bound control stays enabled even when validation
            ' would refuse the run.
            Return _command.CanExecute(parameter)
        End Function

        Public Overrides Function MayExecute(parameter As Object) As Boolean
            If TypeOf _command Is IPermissionCommand Then
                Return DirectCast(_command, IPermissionCommand).MayExecute(parameter)
            End If
            Return True
        End Function

    End Class
End Namespace
