' Named item that can be marked as selected.
Namespace Interfaces
    Public Interface IListItem
        Inherits INamedItem

        Property IsSelected As Boolean
    End Interface

End Namespace
