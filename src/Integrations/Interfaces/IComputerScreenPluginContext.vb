Imports EvvaLin.Interfaces
Imports System.Windows

Namespace Integrations.Interfaces

    ''' <summary>
    ''' The class used to populate the computer screen control center. Includes all the necessary setup and metadata to
    ''' populate the control center with relevant data. 
    ''' </summary>
    Public Interface IComputerScreenPluginContext

        ''' <summary>
        ''' The computer this context was created for.
        ''' </summary>
        ReadOnly Property ComputerID As Integer
        ''' <summary>
        ''' Settable so the host can pass its theme down to the context and its tiles.
        ''' </summary>
        Property ThemeInfo As IThemeInfo

        ''' <summary>
        ''' Returns a sorted list of the corresponding data tiles for the sub screen that will populate the control center.
        ''' </summary>
        Function GetDataTileViewModels() As IEnumerable(Of IComputerScreenPluginDataTileViewModel)

        ''' <summary>
        ''' Returns a user selected list of of action items to show within the control center that directly correspond to the
        ''' sub screen.
        ''' </summary>
        Function GetActionItems() As IEnumerable(Of IActionItemViewModel)

        ''' <summary>
        ''' Returns a user selected list of shortcuts that are to be displayed within the resize panel of the control center
        ''' that directly correspond to the sub screen.
        ''' </summary>
        Function GetShortcuts() As IEnumerable(Of IShortcutItem)

        ''' <summary>
        ''' Notifies the sub screen that the screen will begin to close, and to do any necessary cleanup.
        ''' </summary>
        Sub ComputerScreenClosing(ByVal sender As Object, ByVal e As EventArgs)

    End Interface
End Namespace
