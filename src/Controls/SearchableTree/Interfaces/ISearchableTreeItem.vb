' Contract for one node of the searchable tree. It combines editable naming, tree children, an
' integer key with a parent key, click and double-click commands, toggling, an icon and an
' arbitrary tag.
Imports System.ComponentModel
Imports IxbeDor.Interfaces

Namespace Controls.SearchableTree.Interfaces
    Public Interface ISearchableTreeItem
        Inherits IEditableNamedItem, ITreeItem(Of ISearchableTreeItem), IKeyedItem, ICommandHolder, IDoubleClickCommandHolder, IChild(Of ISearchableTreeItem), IToggleItem, IIconItem

        ReadOnly Property IsEnabled As Boolean
        Property ParentKey As Integer
        Property ShowKey As Boolean
        Property AllowFocus As Boolean
        ReadOnly Property IsSelectable As Boolean
        Property Tag As Object

    End Interface
End Namespace
