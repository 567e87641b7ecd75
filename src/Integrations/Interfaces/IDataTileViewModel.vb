Imports EvvaLin.Interfaces

Namespace Integrations.Interfaces
    ''' <summary>
    ''' Minimized, normal and maximized sizes each get their own state view model.
    ''' </summary>
    Public Interface IDataTileViewModel
        Inherits ITileViewModel

        ReadOnly Property ObjectId As Integer
        ReadOnly Property Icon As IxbeDor.Classes.Constants.Icons

        ReadOnly Property MinimizedViewModel As IDataTileStateViewModel
        ReadOnly Property NormalViewModel As IDataTileStateViewModel
        ReadOnly Property MaximizedViewModel As IDataTileStateViewModel

        ReadOnly Property Type As IxbeDor.Classes.Constants.DataTileType
        ReadOnly Property Category As IxbeDor.Classes.Constants.DataTileCategory

        ''' <summary>
        ''' State is the only writable member here, so callers change the tile's state through it
        ''' while the three state view models above stay read-only.
        ''' </summary>
        Property State As IxbeDor.Classes.Constants.DataTileState

        ''' <summary>
        ''' Takes no arguments and returns nothing, so any outcome must show through the
        ''' implementer's own state or other members.
        ''' </summary>
        Sub CheckAccessibility()
    End Interface
End Namespace
