' Runs an asynchronous delegate as a WPF command and refuses to start a new run until the previous
' one has completed. The base class turns ICommand.Execute into a guarded call of ExecuteAsync and
' routes CanExecuteChanged to the global requery of CommandManager. AsyncRelayCommand keeps the
' current run in Execution and hands the delegate a token owned by a private cancel command. That
' cancel command lives across runs and swaps its token source after a cancelled run. Each start
' and each finish calls InvalidateRequerySuggested so that bound controls evaluate CanExecute
' again.
Imports System.Windows.Input

Namespace Classes

    Public MustInherit Class AsyncRelayCommandBase
        Implements Interfaces.IAsyncCommand
        Implements Interfaces.IPermissionCommand

        ''' <summary>
        ''' Declared Async Sub, so the ICommand caller gets control back at the first Await rather
        ''' than when the run ends.
        ''' </summary>
        Public Async Sub Execute(param As Object) Implements System.Windows.Input.ICommand.Execute
            ' The check is repeated here because Execute can be called directly, without a bound
            ' control having consulted CanExecute first.
            If Not CanExecute(param) Then
                Return
            End If

            Await ExecuteAsync(param)
        End Sub

        Public MustOverride Function CanExecute(param As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute
        Public MustOverride Function ExecuteAsync(param As Object) As Task Implements Interfaces.IAsyncCommand.ExecuteAsync

        ''' <summary>
        ''' Handlers are attached to CommandManager.RequerySuggested rather than stored, so they
        ''' fire whenever WPF requeries all commands.
        ''' </summary>
        Public Custom Event CanExecuteChanged As EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
            AddHandler(value As EventHandler)
                AddHandler System.Windows.Input.CommandManager.RequerySuggested, value
            End AddHandler
            RemoveHandler(value As EventHandler)
                RemoveHandler System.Windows.Input.CommandManager.RequerySuggested, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As EventArgs)
                ' Raising the event requests a global requery instead of calling the handlers
                ' directly.
                System.Windows.Input.CommandManager.InvalidateRequerySuggested()
            End RaiseEvent
        End Event

        ''' <summary>
        ''' Permission checks never restrict these commands: MayExecute is True for every parameter
        ''' and MayExecuteChanges reports False.
        ''' </summary>
        Public Function MayExecute(parameter As Object) As Boolean Implements Interfaces.IPermissionCommand.MayExecute
            Return True
        End Function

        Public ReadOnly Property MayExecuteChanges As Boolean Implements Interfaces.IPermissionCommand.MayExecuteChanges
            Get
                Return False
            End Get
        End Property
    End Class

    Public Class AsyncRelayCommand(Of TResult)
        Inherits AsyncRelayCommandBase

        ''' <summary>
        ''' Receives the token of _cancelCommand at each start.
        ''' </summary>
        Private ReadOnly _command As Func(Of Threading.CancellationToken, Task(Of TResult))
        Private ReadOnly _cancelCommand As CancelAsyncCommand
        ''' <summary>
        ''' Backing field for Execution; it stays Nothing until the first run.
        ''' </summary>
        Private _execution As NotifyTaskCompletion(Of TResult)

        Public Sub New(command As Func(Of System.Threading.CancellationToken, Task(Of TResult)))
            _command = command
            _cancelCommand = New CancelAsyncCommand()
        End Sub

        Public Overrides Function CanExecute(param As Object) As Boolean
            ' True before the first run and after the latest run has completed, and False while a
            ' run is in progress, which blocks overlapping runs.
            Return Execution Is Nothing OrElse Execution.IsCompleted
        End Function

        Public Overrides Async Function ExecuteAsync(param As Object) As Task
            ' This must come before the token is read: after a cancelled run it swaps in a new
            ' token source, so the new run gets an uncancelled token.
            _cancelCommand.NotifyCommandStarting()
            Execution = New NotifyTaskCompletion(Of TResult)(_command(_cancelCommand.Token))
            ' Requery so that controls bound to this command disable while the run is in progress.
            CommandManager.InvalidateRequerySuggested()

            Await Execution.TaskCompletion

            ' The executing mark is cleared before the requery, so the cancel command reports
            ' False and this command reports True again.
            _cancelCommand.NotifyCommandFinished()
            CommandManager.InvalidateRequerySuggested()
        End Function

        Public Property Execution As NotifyTaskCompletion(Of TResult)
            Get
                Return _execution
            End Get
            Set(value As NotifyTaskCompletion(Of TResult))
                _execution = value
            End Set
        End Property

        ''' <summary>
        ''' Cancels the current run through a shared CancellationTokenSource; it can execute only
        ''' while a run is in progress and has not yet been cancelled.
        ''' </summary>
        Private NotInheritable Class CancelAsyncCommand
            Implements System.Windows.Input.ICommand

            Private _cts As System.Threading.CancellationTokenSource
            Private _commandExecuting As Boolean

            Public Sub New()
                _cts = New System.Threading.CancellationTokenSource()
            End Sub

            Public ReadOnly Property Token As System.Threading.CancellationToken
                Get
                    Return _cts.Token
                End Get
            End Property

            Public Sub NotifyCommandStarting()
                _commandExecuting = True
                ' An uncancelled source is reused; a cancelled one cannot be reset, so it is
                ' replaced. Example: run 1 is cancelled and run 2 starts, IsCancellationRequested
                ' is True, and run 2 gets the new source's token.
                If Not _cts.IsCancellationRequested Then
                    Return
                End If
                _cts = New System.Threading.CancellationTokenSource()
                CommandManager.InvalidateRequerySuggested()
            End Sub

            ''' <summary>
            ''' Ends the executing mark, so cancelling is no longer offered once the run is over.
            ''' </summary>
            Public Sub NotifyCommandFinished()
                _commandExecuting = False
            End Sub

            Public Event CanExecuteChanged(obj As Object, e As EventArgs) Implements ICommand.CanExecuteChanged

            Public Sub Execute(parameter As Object) Implements ICommand.Execute
                ' Signals the token that was given to the running delegate; whether the run stops
                ' depends on the delegate observing that token.
                _cts.Cancel()
                CommandManager.InvalidateRequerySuggested()
            End Sub

            Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
                Return _commandExecuting AndAlso Not _cts.IsCancellationRequested
            End Function
        End Class
    End Class

End Namespace
