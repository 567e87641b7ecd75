' Base for synchronous commands: subclasses supply Execute and CanExecute, and the permission
' members default to always permitted.
Namespace Classes
    Public MustInherit Class CommandBase
        Implements Interfaces.IPermissionCommand

        ''' <summary>
        ''' CanExecuteChanged is relayed to CommandManager.RequerySuggested, and raising it requests
        ''' a global requery.
        ''' </summary>
        Public Custom Event CanExecuteChanged As EventHandler Implements System.Windows.Input.ICommand.CanExecuteChanged
            AddHandler(value As EventHandler)
                AddHandler System.Windows.Input.CommandManager.RequerySuggested, value
            End AddHandler
            RemoveHandler(value As EventHandler)
                RemoveHandler System.Windows.Input.CommandManager.RequerySuggested, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As EventArgs)
                System.Windows.Input.CommandManager.InvalidateRequerySuggested()
            End RaiseEvent
        End Event

        ''' <summary>
        ''' Overridable defaults of False here and True from MayExecute; a subclass must override
        ''' both for permission checks to take effect.
        ''' </summary>
        Public Overridable ReadOnly Property MayExecuteChanges As Boolean Implements Interfaces.IPermissionCommand.MayExecuteChanges
            Get
                Return False
            End Get
        End Property

        Public MustOverride Sub Execute(parameter As Object) Implements System.Windows.Input.ICommand.Execute
        Public MustOverride Function CanExecute(parameter As Object) As Boolean Implements System.Windows.Input.ICommand.CanExecute

        Public Overridable Function MayExecute(parameter As Object) As Boolean Implements Interfaces.IPermissionCommand.MayExecute
            Return True
        End Function
    End Class
End Namespace
