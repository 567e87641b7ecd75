' Named item identified by an integer key.
Namespace Interfaces
    Public Interface IKeyedItem
        Inherits INamedItem

        ReadOnly Property Key As Integer

    End Interface
End Namespace
