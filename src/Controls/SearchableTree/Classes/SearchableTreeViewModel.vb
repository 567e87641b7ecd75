' Base view model for a searchable tree. It holds the root items, the selected item, a list of
' checked items, and settings fixed at construction: whether new items are allowed, the maximum
' creation depth, the selection mode and whether the first node is selected by default.
' Overridable members supply default search matching, per-item menus, empty-result display and
' loading state, so subclasses can change them without touching the fixed settings.
Imports IxbeDor.Classes
Imports IxbeDor.Controls.SearchableTree.Enums
Imports IxbeDor.Controls.SearchableTree.Interfaces
Imports IxbeDor.Interfaces

Namespace Controls.SearchableTree.Classes
    Public Class SearchableTreeViewModel : Inherits ViewModelBase : Implements ISearchableTreeViewModel

        Public Sub New(Optional items As IEnumerable(Of ISearchableTreeItem) = Nothing,
                       Optional allowNewItems As Boolean = False,
                       Optional maximumCreationDepth As Integer = Integer.MaxValue,
                       Optional mode As TreeSelectionMode = TreeSelectionMode.Default,
                       Optional defaultSelectFirstNode As Boolean = True)

            ' Nothing or an empty sequence leaves Items empty; otherwise the sequence is
            ' enumerated once for Count and again by ReplaceWith.
            If items IsNot Nothing AndAlso items.Count > 0 Then
                _items.ReplaceWith(items, False)
            End If
            _allowNewItems = allowNewItems
            _maximumCreationDepth = maximumCreationDepth
            _mode = mode
            _defaultSelectFirstNode = defaultSelectFirstNode
        End Sub

        ''' <summary>
        ''' The Items collection instance never changes; only its contents do.
        ''' </summary>
        Private ReadOnly _items As New BindableCollection(Of ISearchableTreeItem)
        Public ReadOnly Property Items As IBindableCollection(Of ISearchableTreeItem) Implements ISearchableTreeViewModel.Items
            Get
                Return _items
            End Get
        End Property

        Private ReadOnly _allowNewItems As Boolean
        Public ReadOnly Property AllowNewItems As Boolean Implements ISearchableTreeViewModel.AllowNewItems
            Get
                Return _allowNewItems
            End Get
        End Property

        Private ReadOnly _maximumCreationDepth As Integer
        Public ReadOnly Property MaximumCreationDepth As Integer Implements ISearchableTreeViewModel.MaximumCreationDepth
            Get
                Return _maximumCreationDepth
            End Get
        End Property

        Private _checkedItems As IList(Of ISearchableTreeItem)
        ''' <summary>
        ''' Created on first read, with the same List returned afterwards, so callers never see
        ''' Nothing; changing its entries raises no notification from this class.
        ''' </summary>
        Public ReadOnly Property CheckedItems As IList(Of ISearchableTreeItem) Implements ISearchableTreeViewModel.CheckedItems
            Get
                If _checkedItems Is Nothing Then
                    _checkedItems = New List(Of ISearchableTreeItem)
                End If
                Return _checkedItems
            End Get
        End Property

        Private _selectedItem As ISearchableTreeItem
        ''' <summary>
        ''' Set by callers through SetProperty; this class does not change it when Items change.
        ''' </summary>
        Public Property SelectedItem As ISearchableTreeItem Implements ISearchableTreeViewModel.SelectedItem
            Get
                Return _selectedItem
            End Get
            Set
                SetProperty(_selectedItem, Value, NameOf(SelectedItem))
            End Set
        End Property

        Private ReadOnly _mode As TreeSelectionMode
        Public ReadOnly Property Mode As TreeSelectionMode Implements ISearchableTreeViewModel.Mode
            Get
                Return _mode
            End Get
        End Property

        ''' <summary>
        ''' The True initializer is always replaced by the constructor argument, which itself
        ''' defaults to True.
        ''' </summary>
        Private ReadOnly _defaultSelectFirstNode As Boolean = True
        Public ReadOnly Property DefaultSelectFirstNode As Boolean Implements ISearchableTreeViewModel.DefaultSelectFirstNode
            Get
                Return _defaultSelectFirstNode
            End Get
        End Property

        Public Overridable ReadOnly Property NewItemPlaceholderName As String Implements ISearchableTreeViewModel.NewItemPlaceholderName
            Get
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Goes through SetProperty and can be overridden; this class itself never sets it.
        ''' </summary>
        Private _isLoading As Boolean
        Public Overridable Property IsLoading As Boolean Implements ISearchableTreeViewModel.IsLoading
            Get
                Return _isLoading
            End Get
            Set
                SetProperty(_isLoading, Value, NameOf(IsLoading))
            End Set
        End Property

        Private _searchOnEnterKey As Boolean = False
        ''' <summary>
        ''' Only subclasses can set this.
        ''' </summary>
        Public Overridable Property SearchOnEnterKey As Boolean Implements ISearchableTreeViewModel.SearchOnEnterKey
            Get
                Return _searchOnEnterKey
            End Get
            Protected Set(value As Boolean)
                SetProperty(_searchOnEnterKey, value, NameOf(SearchOnEnterKey))
            End Set
        End Property

        Private _refreshCommand As IPermissionCommand
        Public Overridable ReadOnly Property RefreshCommand As IPermissionCommand Implements ISearchableTreeViewModel.RefreshCommand
            Get
                Return _refreshCommand
            End Get
        End Property

        ''' <summary>
        ''' By default the empty-result image is shown and the fixed message below is returned;
        ''' subclasses can override either.
        ''' </summary>
        Public Overridable ReadOnly Property ShowEmptyResultImage As Boolean Implements ISearchableTreeViewModel.ShowEmptyResultImage
            Get
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property EmptyResultDisplayMessage As String Implements ISearchableTreeViewModel.EmptyResultDisplayMessage
            Get
                Return "No results found"
            End Get
        End Property

        ''' <summary>
        ''' Case-insensitive substring test under the current culture: header "Accounts" matches
        ''' text "COUNT" because IndexOf returns 2, and empty text gives 0, so every item matches.
        ''' </summary>
        Public Overridable Function SearchMatch(item As ISearchableTreeItem, text As String) As Boolean Implements ISearchableTreeViewModel.SearchMatch
            Return item.Header.IndexOf(text, StringComparison.CurrentCultureIgnoreCase) >= 0
        End Function

        ''' <summary>
        ''' Returns an empty sequence, so items get no menu entries unless a subclass overrides
        ''' this.
        ''' </summary>
        Public Overridable Function ItemMenuGenerator(item As ISearchableTreeItem) As IEnumerable(Of IContextMenuItem) _
            Implements ISearchableTreeViewModel.ItemMenuGenerator
            Return Enumerable.Empty(Of IContextMenuItem)
        End Function

        Public Overridable Async Function CreateKeyedItem(param As Object) As Task(Of ISearchableTreeItem) _
            Implements ISearchableTreeViewModel.CreateKeyedItem
            Throw New NotImplementedException()
        End Function

        Public Overridable Async Function RenameCallback(item As ISearchableTreeItem) As Task _
            Implements ISearchableTreeViewModel.RenameCallback
            Throw New NotImplementedException()
        End Function

    End Class
End Namespace
