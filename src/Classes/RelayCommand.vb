Namespace Classes
    ''' <summary>
    ''' Command that runs the delegates it is given. Without a canExecute delegate it can always
    ''' run, and without a mayExecute delegate it is always permitted.
    ''' </summary>
    Public Class RelayCommand
        Inherits CommandBase
        Implements IDisposable

        Private _execute As Action(Of Object)
        Private _canExecute As Func(Of Object, Boolean)
        Private _mayExecute As Func(Of Object, Boolean)
        Private ReadOnly _mayExecuteChanges As Boolean
        Private _onDispose As Action

        ''' <summary>
        ''' mayExecuteChanges states whether mayExecute can ever answer False; onDispose runs once,
        ''' when the command is disposed.
        ''' </summary>
        Public Sub New(execute As Action(Of Object), Optional canExecute As Func(Of Object, Boolean) = Nothing,
                       Optional mayExecute As Func(Of Object, Boolean) = Nothing, Optional mayExecuteChanges As Boolean = False,
                       Optional onDispose As Action = Nothing)
            If execute Is Nothing Then Throw New ArgumentNullException(NameOf(execute))
            _execute = execute
            _canExecute = canExecute
            _mayExecute = mayExecute
            _mayExecuteChanges = mayExecuteChanges
            _onDispose = onDispose
        End Sub

        Public Overrides ReadOnly Property MayExecuteChanges As Boolean
            Get
                Return _mayExecuteChanges
            End Get
        End Property

        ''' <summary>
        ''' A disposed command does nothing.
        ''' </summary>
        Public Overrides Sub Execute(parameter As Object)
            If _execute IsNot Nothing Then _execute(parameter)
        End Sub

        Public Overrides Function CanExecute(parameter As Object) As Boolean
            If _execute Is Nothing Then Return False
            Return _canExecute Is Nothing OrElse _canExecute(parameter)
        End Function

        Public Overrides Function MayExecute(parameter As Object) As Boolean
            Return _mayExecute Is Nothing OrElse _mayExecute(parameter)
        End Function

        ''' <summary>
        ''' Asks bound controls to read CanExecute again.
        ''' </summary>
        Public Sub OnCanExecuteChanged()
            System.Windows.Input.CommandManager.InvalidateRequerySuggested()
        End Sub

        ''' <summary>
        ''' Drops the delegates, so the command no longer holds their owners alive.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dim onDispose = _onDispose
            _onDispose = Nothing
            _execute = Nothing
            _canExecute = Nothing
            _mayExecute = Nothing
            If onDispose IsNot Nothing Then onDispose()
        End Sub
    End Class
End Namespace
