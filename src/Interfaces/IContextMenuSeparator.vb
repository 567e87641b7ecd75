Namespace Interfaces
    ''' <summary>
    ''' Marks a context-menu item that only draws a separator line.
    ''' </summary>
    Public Interface IContextMenuSeparator
        Inherits IContextMenuItem
    End Interface
End Namespace
