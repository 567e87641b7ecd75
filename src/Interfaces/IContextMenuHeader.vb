Namespace Interfaces
    ''' <summary>
    ''' Marks a context-menu item that only shows a header text.
    ''' </summary>
    Public Interface IContextMenuHeader
        Inherits IContextMenuItem
    End Interface
End Namespace
