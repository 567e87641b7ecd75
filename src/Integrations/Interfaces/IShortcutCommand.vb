Imports System.Windows.Input

Namespace Integrations.Interfaces
    ''' <summary>
    ''' A shortcut command that corresponds to a function within the workspace object that is defined
    '''  to said shortcut command.
    ''' </summary>
    Public Interface IShortcutCommand
        Inherits IShortcutItem

        ''' <summary>
        ''' The command to be executed on the underlying workspace object.
        ''' </summary>
        ReadOnly Property Command As ICommand

    End Interface
End Namespace
