Namespace Integrations.Interfaces
    ''' <summary>
    ''' A shortcut command group. Usually attributes a set of shortcut commands to a collapsable menu.
    ''' </summary>
    Public Interface IShortcutCommandGroup
        Inherits IShortcutItem

        ''' <summary>
        ''' The collection of shortcut commands attributed to this command group.
        ''' Defines and delineates the children of said parent (command group) within the Shortcuts banner.
        ''' </summary>
        ReadOnly Property Children As IEnumerable(Of IShortcutItem)
    End Interface
End Namespace
