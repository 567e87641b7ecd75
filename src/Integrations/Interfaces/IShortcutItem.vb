Namespace Integrations.Interfaces
    ''' <summary>
    ''' Parent interface of shortcut command groups and commands defined within the Shortcuts banner of the control
    ''' center.
    ''' </summary>
    Public Interface IShortcutItem

        ''' <summary>
        ''' The text that appears to the user and illucidates the purpose of the shortcut command group and its
        ''' underlying command.
        ''' </summary>
        ReadOnly Property Text As String

    End Interface
End Namespace
