' Keyed item that also reports its managed type.
Imports EvvaLin.Interfaces

Namespace Interfaces
    Public Interface IManagedItem
        Inherits IKeyedItem

        ReadOnly Property Type As ManagedType

    End Interface
End Namespace
