' Contract for the view model behind the searchable tree. It creates keyed items asynchronously,
' reports what to show for empty results, and exposes the root items, checked items, selection
' mode and current selection. Search matching, per-item context menus and rename handling are
' supplied by the implementer as methods that take an item.
Imports EvvaLin.Interfaces
Imports IxbeDor.Interfaces
Imports IxbeDor.Controls.EmptyResultSetIndicator.Interfaces

Namespace Controls.SearchableTree.Interfaces
    Public Interface ISearchableTreeViewModel
        Inherits IKeyedItemCreator(Of ISearchableTreeItem), IEmptyResultSpecs, ISearchableTreeBehavior
        ReadOnly Property Items As IBindableCollection(Of ISearchableTreeItem)

        ReadOnly Property AllowNewItems As Boolean
        ReadOnly Property MaximumCreationDepth As Integer

        ReadOnly Property CheckedItems As IList(Of ISearchableTreeItem)
        ReadOnly Property Mode As Enums.TreeSelectionMode

        ReadOnly Property NewItemPlaceholderName As String

        Property SelectedItem As ISearchableTreeItem

        Function SearchMatch(ByVal item As ISearchableTreeItem, ByVal text As String) As Boolean

        ReadOnly Property RefreshCommand As IPermissionCommand

        Function ItemMenuGenerator(ByVal item As ISearchableTreeItem) As IEnumerable(Of IContextMenuItem)

        Function RenameCallback(ByVal item As ISearchableTreeItem) As Task

        ReadOnly Property DefaultSelectFirstNode As Boolean

        Property IsLoading As Boolean

    End Interface

End Namespace
