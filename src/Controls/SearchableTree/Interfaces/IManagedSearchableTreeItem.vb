Imports IxbeDor.Interfaces

Namespace Controls.SearchableTree.Interfaces
    ''' <summary>
    ''' A tree item that stands for a managed object: its Key together with its ManagedType, so the
    ''' content that receives the selected item can load that object.
    ''' </summary>
    Public Interface IManagedSearchableTreeItem
        Inherits ISearchableTreeItem, IManagedItem

    End Interface
End Namespace
