' Extends IListItem with an IsExpanded flag that can be set.
Namespace Interfaces
    Public Interface ITreeItem
        Inherits IListItem

        Property IsExpanded As Boolean
    End Interface
End Namespace
