' Stand-in for the parts of DevExpress WPF bars (DevExpress.Xpf.Bars) that the grid menus name,
' which are not served: menu items and the action that removes a named item, kept plain.
Imports System.Windows.Input

Namespace DevExpress.Xpf.Bars
    Public Interface IBarManagerControllerAction
    End Interface

    Public Class BarItem
        Implements IBarManagerControllerAction

        Public Property Content As Object
        Public Property Command As ICommand
        Public Property CommandParameter As Object
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    Public Class BarSubItem
        Inherits BarItem

        Public Property ItemLinksSource As IEnumerable
    End Class

    Public Class BarItemSeparator
        Implements IBarManagerControllerAction
    End Class

    ''' <summary>
    ''' Removes the item named ItemName, and its links, from a menu.
    ''' </summary>
    Public Class RemoveBarItemAndLinkAction
        Implements IBarManagerControllerAction

        Public Property ItemName As String
    End Class
End Namespace
