' Base contract for tiles: identity by Guid and name, visibility and accessibility flags, and a
' click command.
Imports EvvaLin.Interfaces
Imports System.Windows.Input

Namespace Integrations.Interfaces
    Public Interface ITileViewModel

        ReadOnly Property Guid As System.Guid
        ReadOnly Property Name As String
        Property IsVisible As Boolean
        Property IsAccessible As Boolean
        ReadOnly Property TileClickCommand As ICommand
    End Interface
End Namespace
