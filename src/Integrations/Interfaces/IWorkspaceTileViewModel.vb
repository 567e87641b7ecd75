' Tile that lists related data tile Guids and navigation commands, with active and enabled flags
' and an icon.
Imports EvvaLin.Interfaces
Imports System.Collections.ObjectModel

Namespace Integrations.Interfaces
    Public Interface IWorkspaceTileViewModel
        Inherits ITileViewModel

        Property DataTileGuids As IEnumerable(Of Guid)
        Property NavigationCommands As ObservableCollection(Of Object)

        Property IsActive As Boolean
        Property IsEnabled As Boolean
        Property Icon As IxbeDor.Classes.Constants.Icons
    End Interface
End Namespace
