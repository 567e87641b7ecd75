' Contract for an action item shown as an icon with a tooltip, a click command, shortcut items,
' theme info and a custom popup placement callback.
Imports System.Windows.Media
Imports EvvaLin.Interfaces
Imports System.Windows.Input
Imports System.Windows.Controls.Primitives

Namespace Integrations.Interfaces
    Public Interface IActionItemViewModel
        Property Icon As ImageSource
        Property ToolTip As String
        Property CustomPopupPlacementCallback As CustomPopupPlacementCallback
        Property ClickCommand As ICommand
        Property ShortcutItems As IEnumerable(Of IShortcutItem)
        Property ThemeInfo As IThemeInfo
    End Interface
End Namespace
