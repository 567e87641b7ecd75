' Contract for an icon button view model that parents context menu items and decides how the
' button shows when it has no items.
Imports System.Windows
Imports IxbeDor.Controls.Buttons.IconButton.Interfaces
Imports IxbeDor.Interfaces

Namespace Controls.Buttons.MenuIconButton.Interfaces
    Public Interface IMenuIconButtonViewModel
        Inherits IIconButtonViewModelBase, IParent(Of IContextMenuItem)

        Enum VisibleState
            Collapsed
            Disabled
        End Enum

        Property EmptyVisibilityState As VisibleState

        Property CommandParameter As Object
    End Interface
End Namespace
