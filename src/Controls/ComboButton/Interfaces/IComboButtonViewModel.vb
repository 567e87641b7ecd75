' Contract for a combo button view model that carries a command, a header, an icon and child menu
' items. It also reports its mode and how it looks when it has no children.
Imports System.ComponentModel
Imports EvvaLin.Interfaces
Imports IxbeDor.Interfaces

Namespace Controls.ComboButton.Interfaces
    Public Interface IComboButtonViewModel
        Inherits ICommandHolder, INamedItem, IParent(Of IContextMenuItem), IIconItem

        ReadOnly Property VisibleStateWithNoChildren As VisibleState
        Enum VisibleState
            Hidden
            Disabled
        End Enum

        ReadOnly Property Mode As ComboButtonMode
        Enum ComboButtonMode
            Command
            Menu
        End Enum
    End Interface
End Namespace
