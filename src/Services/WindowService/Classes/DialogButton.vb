' Represents one dialog button: a header text, the DialogResult it stands for, and an optional
' predicate deciding whether it is enabled. CanExecute asks the predicate on every read, so the
' enabled state follows whatever the predicate checks. Dispose drops the predicate reference.
Imports IxbeDor.Classes
Imports IxbeDor.Services.WindowService.Interfaces

Namespace Services.WindowService.Classes

    Public Class DialogButton
        Inherits ViewModelBase
        Implements IDialogButton

        Public Sub New(
            header As String,
            dialogResult As Enums.DialogResult,
            Optional canExecute As Func(Of Boolean) = Nothing)

            _header = header
            _dialogResult = dialogResult
            _canExecute = canExecute

        End Sub

        Public ReadOnly Property DialogResult As Enums.DialogResult Implements IDialogButton.DialogResult

            Get
                Return _dialogResult
            End Get

        End Property

        Public ReadOnly Property Header As String Implements IDialogButton.Header

            Get
                Return _header
            End Get

        End Property

        Friend ReadOnly Property CanExecute As Boolean Implements IDialogButton.CanExecute

            Get
                ' With no predicate the button counts as always enabled. Otherwise the delegate
                ' runs on each read and nothing is cached.
                Return _canExecute Is Nothing OrElse _canExecute.Invoke()
            End Get

        End Property

        Private _dialogResult As Enums.DialogResult
        Private _header As String
        Private _canExecute As Func(Of Boolean)

        Private disposedValue As Boolean ' To detect redundant calls

        Protected Overridable Sub Dispose(disposing As Boolean)

            ' Guarded so that a second Dispose call does no further work.
            If Not Me.disposedValue Then

                If disposing Then

                    _canExecute = Nothing

                End If

            End If

            ' Set even when disposing is False, so a later Dispose(True) will not clear the
            ' predicate.
            Me.disposedValue = True

        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose

            Me.Dispose(True)

        End Sub

    End Class

End Namespace
