' Exposes a MaximizeTile event carrying MaximizeTileEventArgs.
Imports IxbeDor.Integrations.Classes

Namespace Integrations.Interfaces
    Public Interface IMaximizeTiles
        Event MaximizeTile As EventHandler(Of MaximizeTileEventArgs)
    End Interface
End Namespace
