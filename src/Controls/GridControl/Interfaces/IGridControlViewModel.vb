' Contracts for grid control view models. A non-generic base exposes columns, header buttons,
' menus, item counts and loading state, with change notification. A generic layer adds typed
' items, a selection and an asynchronous item fetch. Volatile variants also receive updates, track
' active and loaded state, and can fetch a count asynchronously. The generic volatile interface
' merges the volatile base with the typed layer, so one implementation serves callers of either.
Imports System.ComponentModel
Imports System.Windows.Input
Imports IxbeDor.Controls.ComboButton.Interfaces
Imports IxbeDor.Controls.GridControl.Classes
Imports IxbeDor.Interfaces

Namespace Controls.GridControl.Interfaces
    Public Interface IGridControlViewModel
        Inherits INotifyPropertyChanged
        Event ItemDisplayChanged()
        ReadOnly Property Guid As Guid

        ReadOnly Property AllowMultiSelect As Boolean

        ReadOnly Property HeaderItems As IBindableCollection(Of IComboButtonViewModel)
        ReadOnly Property RowDoubleClickCommand As IPermissionCommand

        ReadOnly Property Columns As IEnumerable(Of GridColumn)
        ReadOnly Property InfiniteScrolling As Boolean

        Property TotalItemCount As Integer
        Property FilteredItemCount As Integer

        ReadOnly Property ColumnMenuItems As Enums.ColumnMenuItem
        ReadOnly Property RowMenuItems As IEnumerable(Of IContextMenuItem)
        ReadOnly Property RefreshCommand As ICommand

        Property CellViewFinder As Services.ViewFinder.Interfaces.IViewFinder(Of String)

        Property IsLoading As Boolean

        ReadOnly Property IsSearchCollapsible As Boolean

    End Interface

    Public Interface IGridControlViewModel(Of T)
        Inherits IGridControlViewModel

        ''' <summary>
        ''' Returns a task, so callers can await the fetch instead of blocking.
        ''' </summary>
        Function GetItems() As Task(Of IEnumerable(Of T))

        ReadOnly Property Items As IBindableCollection(Of T)
        ReadOnly Property Selection As IBindableCollection(Of T)
        Property DetailsViewFinder As Services.ViewFinder.Interfaces.ISingleViewFinder(Of T)
    End Interface

    Public Interface IVolatileGridControlViewModel
        Inherits IUpdateReceiver, IActiveState, IGridControlViewModel

        Event TargetUpdated()

        Property IsLoaded As Boolean

        ''' <summary>
        ''' Asynchronous like GetItems, so a count can be fetched separately from the items.
        ''' </summary>
        Function GetCount() As Task(Of Integer)
    End Interface

    Public Interface IVolatileGridControlViewModel(Of T)
        Inherits IVolatileGridControlViewModel, IGridControlViewModel(Of T)
    End Interface

    ''' <summary>
    ''' Inherits nothing and stands apart from the other grid interfaces, so visibility can be added
    ''' to any implementation on its own.
    ''' </summary>
    Public Interface IVisibileGridControlViewModel
        Property IsVisible As Boolean

    End Interface

End Namespace
