' Event arguments carrying the tree item involved in a selected-item change, fixed at
' construction.
Imports IxbeDor.Controls.SearchableTree.Interfaces
Namespace Controls.SearchableTree.Classes
Public NotInheritable Class SelectedItemChangedEventArgs
    Inherits EventArgs

    Public Sub New(item As ISearchableTreeItem)
        _item = item
    End Sub

    Private ReadOnly _item As ISearchableTreeItem
    Public ReadOnly Property Item As ISearchableTreeItem
        Get
            Return _item
        End Get
    End Property

End Class
End Namespace
