' Defines the column description that grid view models carry, and a two-level view model for a
' grid. An untyped abstract base holds the grid configuration, loading flag and counters. A
' generic subclass adds the typed row collection, the selection and the refresh logic. The generic
' constructor forwards its settings to the base, which copies the columns and stores the flags as
' read-only state. A refresh runs from RefreshCommand into RefreshAction, which awaits the
' overridable GetItems, swaps in a new Items collection, moves the change handler onto it and sets
' TotalItemCount.
Imports IxbeDor.Classes
Imports IxbeDor.Controls.GridControl.Interfaces
Imports IxbeDor.Interfaces
Imports IxbeDor.Controls.EmptyResultSetIndicator.Interfaces
Imports IxbeDor.Controls.ComboButton.Interfaces
Imports System.Linq
Imports System.Windows.Input
Imports IxbeDor.Controls.GridControl.Enums

Namespace Controls.GridControl.Classes

    ' Has to be splitted in 2 sense grid_control -> grid_view_model does not need to know about DXGrid bindings
    Public Class GridColumn
        ''' <summary>
        ''' The Name of the Column this is for the developer
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks> You can use dots, exp. If you databind columns to objects e.g. Company (itself may have sub objects) and you want to bind
        ''' a property of the company class to the column you can use dots here "Comp.Address.City" to bind Comp.Address to the column Column.Property "City"</remarks>
        Public Property Name As String
        Public Property PropertyName As String

        ''' <summary>
        ''' The Header of the column that will be displayed in the user interface does not need to be localized, this must be done in the viewmodel !
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Header As String
        ''' <summary>
        ''' Defaults to Double.NaN rather than 0, so an unset width can be told apart from a zero
        ''' width. Test it with Double.IsNaN, because NaN = NaN is False.
        ''' </summary>
        Public Property Width As Double = Double.NaN
        Public Property Order As Integer

        Public Property IsDefault As Boolean                        ' = Col in default layout (Remove from columnchooser (to readd it defaultlayout must be loaded))
        Public Property ContentAlignment As Enums.ColumnContentAlignment = Enums.ColumnContentAlignment.Left

        Public Property CustomContent As Boolean
        Public Property AllowSorting As Boolean = True
        Public Property AllowSearch As Boolean = True
        Public Property IsSecret As Boolean = False                 ' Sharepointinfo or similar, not searchable and should be hidden on exports
        Public Property SearchProperty As String                    ' resolve templateselector problems with grid, exp: AESSearchtext
        Public Property SearchStringConverts As Dictionary(Of String, Object)
    End Class

    ''' <summary>
    ''' Adds typed rows and selection to the base. Whoever replaces _items must also move the
    ''' CollectionChanged handler, as RefreshAction does.
    ''' </summary>
    Public Class GridControlViewModel(Of T)
        Inherits GridControlViewModel
        Implements IGridControlViewModel(Of T), IDisposable

        Public Sub New(guid As Guid,
                       Optional columns As IEnumerable(Of GridColumn) = Nothing,
                       Optional columnMenuItems As ColumnMenuItem = ColumnMenuItem.ColumnChooser Or ColumnMenuItem.FilterEditor,
                       Optional allowMultiSelect As Boolean = True,
                       Optional cellViewFinderFactory As Services.ViewFinder.Interfaces.IViewFinderFactory(Of String) = Nothing,
                       Optional isSearchCollapsable As Boolean = True,
                       Optional infiniteScrolling As Boolean = False)
            ' The base call must come first. VB runs this class's field initializers
            ' (_refreshCommand, _items, _selection) right after it, so _items already exists when
            ' the handler below is attached.
            MyBase.New(guid, columns, columnMenuItems, allowMultiSelect, isSearchCollapsable, infiniteScrolling)
            ' This subscribes to the collection instance present at construction, and a refresh
            ' moves the subscription to its new collection. Each add, remove or clear on the
            ' subscribed instance is reported as a TotalItemCount change.
            AddHandler _items.CollectionChanged, AddressOf Items_CollectionChanged
            ' Without a factory argument, a new ViewFinderFactory builds the cell view finder
            ' through Create(Of String). Otherwise the given factory's Create is used.
            If cellViewFinderFactory Is Nothing Then
                Me.CellViewFinder = (New Services.ViewFinder.Classes.ViewFinderFactory).Create(Of String)()
            Else
                Me.CellViewFinder = cellViewFinderFactory.Create()
            End If
        End Sub

#Region "Properties"
        ''' <summary>
        ''' Built once per instance. Executing it starts RefreshAction.
        ''' </summary>
        Private _refreshCommand As ICommand = New RelayCommand(AddressOf RefreshAction, Nothing, Nothing, False, Nothing)
        Public Overrides ReadOnly Property RefreshCommand As ICommand
            Get
                Return _refreshCommand
            End Get
        End Property

        ''' <summary>
        ''' RefreshAction replaces this instance on each refresh. A caller holding an earlier
        ''' reference keeps the old collection and learns of the new one only through the Items
        ''' notification.
        ''' </summary>
        Protected _items As IBindableCollection(Of T) = New BindableCollection(Of T)
        Public Overridable ReadOnly Property Items As IBindableCollection(Of T) Implements IGridControlViewModel(Of T).Items
            Get
                Return _items
            End Get
        End Property

        ''' <summary>
        ''' Unlike _items, this collection is never replaced. It is only cleared on Dispose.
        ''' </summary>
        Private _selection As BindableCollection(Of T) = New BindableCollection(Of T)
        Public ReadOnly Property Selection As IBindableCollection(Of T) Implements IGridControlViewModel(Of T).Selection
            Get
                Return _selection
            End Get
        End Property

        Public Property DetailsViewFinder As Services.ViewFinder.Interfaces.ISingleViewFinder(Of T) Implements IGridControlViewModel(Of T).DetailsViewFinder

#End Region

        ''' <summary>
        ''' Only raises the TotalItemCount notification. The stored count changes only when the
        ''' property is assigned, as RefreshAction does.
        ''' </summary>
        Protected Sub Items_CollectionChanged(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
            NotifyPropertyChanged("TotalItemCount")
        End Sub

        ''' <summary>
        ''' Set after the first Dispose(…) call, so any later call skips the cleanup.
        ''' </summary>
        Private disposedValue As Boolean

        ''' <summary>
        ''' With disposing False, nothing is cleared; the instance is only marked as disposed.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    'free other managed objects that implement
                    'IDisposable only
                    If Not _items Is Nothing Then
                        ' Clearing while the handler is still attached raises one more
                        ' TotalItemCount notification for the emptied collection.
                        If _items.Count > 0 Then _items.Clear()
                    End If
                    ' Goes through the Items property, which returns _items unless a subclass
                    ' overrides it. This therefore has to run before _items is set to Nothing.
                    RemoveHandler Items.CollectionChanged, AddressOf Items_CollectionChanged
                    _items = Nothing

                    If Not _selection Is Nothing Then
                        If _selection.Count > 0 Then
                            _selection.Clear(False)
                        End If
                    End If
                    ' HeaderItems belongs to the base class but is emptied here, because the base
                    ' has no Dispose of its own.
                    HeaderItems.Clear()
                    _selection = Nothing
                End If
            End If
            Me.disposedValue = True
        End Sub


        Public Sub Dispose() Implements IDisposable.Dispose
            ' This code added by Visual Basic to correctly implement the disposable pattern.
            Dispose(True)
        End Sub

        ''' <summary>
        ''' Async Sub, so the command that calls it cannot await it. Every exception from the fetch
        ''' must therefore be caught inside this method. IsLoading is True for the whole time
        ''' GetItems is pending.
        ''' </summary>
        Private Async Sub RefreshAction(param As Object)
            Me.IsLoading = True
            Try
                ' preserve column layout brakes
                Dim rows = Await GetItems()
                ' Detaching before the swap stops the discarded collection from still raising
                ' TotalItemCount notifications.
                RemoveHandler _items.CollectionChanged, AddressOf Items_CollectionChanged
                _items = New BindableCollection(Of T)(rows)
                AddHandler _items.CollectionChanged, AddressOf Items_CollectionChanged

                ' Example: GetItems returns 3 rows, so the new collection holds 3 and
                ' TotalItemCount becomes 3, raising its own notification.
                TotalItemCount = _items.Count
            Catch ex As Exception
                Logger.Instance?.LogException(ex, $"GRID={Guid}")
            Finally
                ' This runs on success and failure alike. An exception from GetItems is logged,
                ' and the previous Items and TotalItemCount stay in place.
                Me.IsLoading = False
            End Try
            ' Runs after the Try block on success and failure alike, so bindings re-read Items
            ' even when the fetch failed and the collection is unchanged.
            NotifyPropertyChanged("Items")
        End Sub

        ''' <summary>
        ''' The default supplies no rows, so a refresh without an override leaves an empty
        ''' collection and a TotalItemCount of 0. Subclasses override this to fetch their data.
        ''' </summary>
        Public Overridable Async Function GetItems() As Task(Of IEnumerable(Of T)) Implements IGridControlViewModel(Of T).GetItems
            Return Await Task.FromResult(Enumerable.Empty(Of T)())
        End Function

    End Class

    ''' <summary>
    ''' Holds everything about a grid that does not depend on the row type. Most values are fixed by
    ''' the constructor and exposed read-only; subclasses must supply RefreshCommand.
    ''' </summary>
    Public MustInherit Class GridControlViewModel
        Inherits ViewModelBase
        Implements IGridControlViewModel, IKeyBindingProvider, IEmptyResultSpecs
        Public Sub New(guid As Guid,
                       Optional columns As IEnumerable(Of GridColumn) = Nothing,
                       Optional columnMenuItems As ColumnMenuItem = ColumnMenuItem.ColumnChooser Or ColumnMenuItem.FilterEditor,
                       Optional allowMultiSelect As Boolean = True,
                       Optional isSearchCollapsable As Boolean = True,
                       Optional infiniteScrolling As Boolean = False)
            ' When columns is Nothing, the grid starts with an empty column list. Otherwise the
            ' elements are copied once, so the list does not follow later changes to the caller's
            ' sequence, though the GridColumn objects themselves are shared.
            If columns IsNot Nothing Then
                For Each col In columns
                    _columns.Add(col)
                Next
            End If

            _guid = guid
            _columnMenuItems = columnMenuItems
            _allowMultiSelect = allowMultiSelect
            _isSearchCollapsable = isSearchCollapsable
            _infiniteScrolling = infiniteScrolling
        End Sub

#Region "Properties"
        Private _isSearchCollapsable As Boolean
        Public ReadOnly Property IsSearchCollapsible As Boolean Implements IGridControlViewModel.IsSearchCollapsible
            Get
                Return _isSearchCollapsable
            End Get
        End Property

        Public MustOverride ReadOnly Property RefreshCommand As ICommand Implements IGridControlViewModel.RefreshCommand
        ''' <summary>
        ''' Disposal of the generic subclass clears this collection.
        ''' </summary>
        Private _headerItems As BindableCollection(Of IComboButtonViewModel) = New BindableCollection(Of IComboButtonViewModel)
        Public Overridable ReadOnly Property HeaderItems As IBindableCollection(Of IComboButtonViewModel) Implements Interfaces.IGridControlViewModel.HeaderItems
            Get
                Return _headerItems
            End Get
        End Property

        Private _rowDoubleClickCommand As IPermissionCommand
        Public Overridable ReadOnly Property RowDoubleClickCommand As IPermissionCommand Implements IGridControlViewModel.RowDoubleClickCommand
            Get
                Return _rowDoubleClickCommand
            End Get
        End Property

        ''' <summary>
        ''' No key bindings by default; subclasses override to add some.
        ''' </summary>
        Public Overridable ReadOnly Property KeyBindings As IEnumerable(Of KeyBinding) Implements IKeyBindingProvider.KeyBindings
            Get
                Return Enumerable.Empty(Of KeyBinding)()
            End Get
        End Property

        Private _isLoading As Boolean
        Public Overridable Property IsLoading As Boolean Implements IGridControlViewModel.IsLoading
            Get
                Return _isLoading
            End Get
            Set(value As Boolean)
                SetProperty(_isLoading, value, "IsLoading")
            End Set
        End Property

        ''' <summary>
        ''' Same value as the constructors' default columnMenuItems argument.
        ''' </summary>
        Protected Const _defaultColumnMenuItems As ColumnMenuItem = ColumnMenuItem.ColumnChooser Or ColumnMenuItem.FilterEditor
        Private _columnMenuItems As ColumnMenuItem
        Public Overridable ReadOnly Property ColumnMenuItems As ColumnMenuItem Implements Interfaces.IGridControlViewModel.ColumnMenuItems
            Get
                Return _columnMenuItems
            End Get
        End Property

        Public Overridable ReadOnly Property RowMenuItems As IEnumerable(Of IxbeDor.Interfaces.IContextMenuItem) Implements Interfaces.IGridControlViewModel.RowMenuItems
            Get
                Return Enumerable.Empty(Of IxbeDor.Interfaces.IContextMenuItem)()
            End Get
        End Property

        Private _guid As Guid
        Public ReadOnly Property Guid As Guid Implements IGridControlViewModel.Guid
            Get
                Return _guid
            End Get
        End Property

        Private _columns As New List(Of GridColumn)
        ''' <summary>
        ''' Exposes the private list only as IEnumerable, so callers cannot add or remove columns
        ''' through this property.
        ''' </summary>
        Public Overridable ReadOnly Property Columns As IEnumerable(Of GridColumn) Implements Interfaces.IGridControlViewModel.Columns
            Get
                Return _columns
            End Get
        End Property

        Private _allowMultiSelect As Boolean = True
        Public ReadOnly Property AllowMultiSelect As Boolean Implements IGridControlViewModel.AllowMultiSelect
            Get
                Return _allowMultiSelect
            End Get
        End Property

        Private _totalItemCount As Integer

        Public Overridable Property TotalItemCount As Integer Implements IGridControlViewModel.TotalItemCount
            Get
                Return _totalItemCount
            End Get
            Set(value As Integer)
                SetProperty(_totalItemCount, value, "TotalItemCount")
            End Set
        End Property

        Private _cellViewFinder As Services.ViewFinder.Interfaces.IViewFinder(Of String)
        ''' <summary>
        ''' Assigned by the generic constructor. The setter raises no change notification, unlike
        ''' IsLoading or TotalItemCount.
        ''' </summary>
        Public Property CellViewFinder As Services.ViewFinder.Interfaces.IViewFinder(Of String) Implements IGridControlViewModel.CellViewFinder
            Get
                Return _cellViewFinder
            End Get
            Set(value As Services.ViewFinder.Interfaces.IViewFinder(Of String))
                _cellViewFinder = value
            End Set
        End Property

        Private _infiniteScrolling As Boolean
        Public ReadOnly Property InfiniteScrolling As Boolean Implements IGridControlViewModel.InfiniteScrolling
            Get
                Return _infiniteScrolling
            End Get
        End Property
        Private _filteredItemCount As Integer
        Public Overridable Property FilteredItemCount As Integer Implements Interfaces.IGridControlViewModel.FilteredItemCount
            Get
                Return _filteredItemCount
            End Get
            Set(value As Integer)
                SetProperty(_filteredItemCount, value, "FilteredItemCount")
            End Set
        End Property

        Public Event ItemDisplayChanged() Implements IGridControlViewModel.ItemDisplayChanged

        ''' <summary>
        ''' Nothing in this class calls it. Subclasses call or override it to raise
        ''' ItemDisplayChanged, which carries no arguments.
        ''' </summary>
        Protected Overridable Sub OnItemDisplayChanged()
            RaiseEvent ItemDisplayChanged()
        End Sub

#End Region

        ''' <summary>
        ''' Default empty-result settings: no image and an empty message. Subclasses override these
        ''' to show something when the grid has no rows.
        ''' </summary>
        Public Overridable ReadOnly Property ShowEmptyResultImage As Boolean Implements IEmptyResultSpecs.ShowEmptyResultImage
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property EmptyResultDisplayMessage As String Implements IEmptyResultSpecs.EmptyResultDisplayMessage
            Get
                Return String.Empty
            End Get
        End Property
    End Class

End Namespace
