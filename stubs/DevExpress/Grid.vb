' Stand-in for DevExpress WPF grid (DevExpress.Xpf.Grid, DevExpress.Xpf.Grid.Native), which is not
' served: the grid types and members the library names, kept plain. The grid keeps its items,
' columns, selection and filter as state and raises its events when they change; it draws, sorts
' and filters nothing itself.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup
Imports DevExpress.Data
Imports DevExpress.Data.Filtering
Imports DevExpress.Utils
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Editors.Filtering

<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/grid", "DevExpress.Xpf.Grid")>

Namespace DevExpress.Xpf.Grid
    ''' <summary>
    ''' Items, selection and filter of a data control. The visible row count follows the items,
    ''' since the stand-in filters nothing.
    ''' </summary>
    Public MustInherit Class DataControlBase
        Inherits Control
        Implements INotifyPropertyChanged

        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(Object), GetType(DataControlBase), New PropertyMetadata(Nothing, AddressOf OnItemsSourceChanged))
        Public Shared ReadOnly SelectedItemsProperty As DependencyProperty = DependencyProperty.Register("SelectedItems", GetType(IList), GetType(DataControlBase))
        Public Shared ReadOnly FilterCriteriaProperty As DependencyProperty = DependencyProperty.Register("FilterCriteria", GetType(CriteriaOperator), GetType(DataControlBase), New PropertyMetadata(Nothing, AddressOf OnFilterCriteriaChanged))

        Public Shared ReadOnly ItemsSourceChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("ItemsSourceChanged", RoutingStrategy.Direct, GetType(RoutedEventHandler), GetType(DataControlBase))
        Public Shared ReadOnly FilterChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("FilterChanged", RoutingStrategy.Direct, GetType(RoutedEventHandler), GetType(DataControlBase))

        Private _visibleRowCount As Integer

        Public Sub New()
            SelectedItems = New ObservableCollection(Of Object)()
        End Sub

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Custom Event FilterChanged As RoutedEventHandler
            AddHandler(value As RoutedEventHandler)
                [AddHandler](FilterChangedEvent, value)
            End AddHandler
            RemoveHandler(value As RoutedEventHandler)
                [RemoveHandler](FilterChangedEvent, value)
            End RemoveHandler
            RaiseEvent(sender As Object, e As RoutedEventArgs)
            End RaiseEvent
        End Event

        Public Property ItemsSource As Object
            Get
                Return GetValue(ItemsSourceProperty)
            End Get
            Set(value As Object)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property

        Public Property SelectedItems As IList
            Get
                Return DirectCast(GetValue(SelectedItemsProperty), IList)
            End Get
            Set(value As IList)
                SetValue(SelectedItemsProperty, value)
            End Set
        End Property

        Public Property SelectedItem As Object

        Public Property FilterCriteria As CriteriaOperator
            Get
                Return DirectCast(GetValue(FilterCriteriaProperty), CriteriaOperator)
            End Get
            Set(value As CriteriaOperator)
                SetValue(FilterCriteriaProperty, value)
            End Set
        End Property

        Public Property SupportDomainDataSource As Boolean

        ''' <summary>
        ''' The component a filter editor edits: the data control itself.
        ''' </summary>
        Public ReadOnly Property FilteredComponent As Object
            Get
                Return Me
            End Get
        End Property

        Public Property VisibleRowCount As Integer
            Get
                Return _visibleRowCount
            End Get
            Protected Set(value As Integer)
                If _visibleRowCount = value Then Return
                _visibleRowCount = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(VisibleRowCount)))
            End Set
        End Property

        ''' <summary>
        ''' The rows: the list of an IListSource, or the items of the items source; Nothing when
        ''' there is neither.
        ''' </summary>
        Protected ReadOnly Property Rows As IList
            Get
                If TypeOf ItemsSource Is IListSource Then Return DirectCast(ItemsSource, IListSource).GetList()
                Return If(TryCast(ItemsSource, IList), TryCast(ItemsSource, IEnumerable)?.Cast(Of Object)().ToList())
            End Get
        End Property

        ''' <summary>
        ''' Row handles are positions in the rows.
        ''' </summary>
        Public Function GetRow(rowHandle As Integer) As Object
            Dim rows = Me.Rows
            ' In the DevExpress grid, group rows have negative handles and handles follow sorting
            ' and filtering. Here any negative handle gives Nothing, as does one past the end, and
            ' handles follow the unsorted, unfiltered items.
            If rows Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= rows.Count Then Return Nothing
            Return rows(rowHandle)
        End Function

        ''' <summary>
        ''' Counts the rows again.
        ''' </summary>
        Public Sub RefreshData()
            VisibleRowCount = If(Rows?.Count, 0)
        End Sub

        ''' <summary>
        ''' The element itself when it is a view, the view of a grid, or Nothing.
        ''' </summary>
        Public Shared Function GetActiveView(element As DependencyObject) As DataViewBase
            Return If(TryCast(element, DataViewBase), TryCast(element, GridControl)?.View)
        End Function

        Private Shared Sub OnItemsSourceChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim control = DirectCast(d, DataControlBase)
            control.RefreshData()
            control.RaiseEvent(New RoutedEventArgs(ItemsSourceChangedEvent, control))
        End Sub

        ''' <summary>
        ''' A list server gets the filter through Apply, and the rows are counted again.
        ''' </summary>
        Private Shared Sub OnFilterCriteriaChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim control = DirectCast(d, DataControlBase)
            Dim server = TryCast(control.Rows, IListServer)
            If server IsNot Nothing Then
                ' The DevExpress grid hands a list server its current sort, group and summary
                ' settings along with the filter. This call passes none of them, so the server is
                ' left unsorted and ungrouped. Sources that are not list servers are neither
                ' filtered nor counted again.
                server.Apply(control.FilterCriteria, Nothing, 0, Nothing, Nothing)
                control.RefreshData()
            End If
            control.RaiseEvent(New RoutedEventArgs(FilterChangedEvent, control))
        End Sub
    End Class

    Public Enum MultiSelectMode
        None
        Row
    End Enum

    Public Delegate Sub GridSelectionChangedEventHandler(sender As Object, e As GridSelectionChangedEventArgs)
    Public Delegate Sub CurrentItemChangedEventHandler(sender As Object, e As CurrentItemChangedEventArgs)

    Public Class GridSelectionChangedEventArgs
        Inherits RoutedEventArgs
    End Class

    Public Class CurrentItemChangedEventArgs
        Inherits RoutedEventArgs

        Public Sub New(oldItem As Object, newItem As Object)
            Me.OldItem = oldItem
            Me.NewItem = newItem
        End Sub

        Public ReadOnly Property OldItem As Object
        Public ReadOnly Property NewItem As Object
    End Class

    ''' <summary>
    ''' The grid: columns, sorting, summaries and one view. Selection changes and current item
    ''' changes are raised as they happen.
    ''' </summary>
    Public Class GridControl
        Inherits DataControlBase

        Public Shared ReadOnly CurrentItemProperty As DependencyProperty = DependencyProperty.Register("CurrentItem", GetType(Object), GetType(GridControl), New PropertyMetadata(Nothing, AddressOf OnCurrentItemChanged))

        Private _view As DataViewBase

        Public Sub New()
            AddHandler DirectCast(SelectedItems, INotifyCollectionChanged).CollectionChanged, Sub(s, e) RaiseEvent SelectionChanged(Me, New GridSelectionChangedEventArgs())
        End Sub

        ''' <summary>
        ''' The view becomes a logical child of the grid, so it finds the grid's resources and names.
        ''' </summary>
        Public Property View As DataViewBase
            Get
                Return _view
            End Get
            Set(value As DataViewBase)
                If _view Is value Then Return
                If _view IsNot Nothing Then
                    _view.DataControl = Nothing
                    RemoveLogicalChild(_view)
                End If
                _view = value
                If _view IsNot Nothing Then
                    AddLogicalChild(_view)
                    _view.DataControl = Me
                End If
            End Set
        End Property

        Public ReadOnly Property Columns As New ObservableCollection(Of GridColumn)
        Public ReadOnly Property TotalSummary As New ObservableCollection(Of GridSummaryItem)
        Public ReadOnly Property SortInfo As New ObservableCollection(Of GridSortInfo)
        Public Property SelectionMode As MultiSelectMode
        Public Property AutoExpandAllGroups As Boolean

        Public Property CurrentItem As Object
            Get
                Return GetValue(CurrentItemProperty)
            End Get
            Set(value As Object)
                SetValue(CurrentItemProperty, value)
            End Set
        End Property

        Public Event EndSorting As RoutedEventHandler
        Public Event SelectionChanged As GridSelectionChangedEventHandler
        Public Event CurrentItemChanged As CurrentItemChangedEventHandler

        Public Sub SelectItem(rowHandle As Integer)
            Dim row = GetRow(rowHandle)
            If row IsNot Nothing AndAlso Not SelectedItems.Contains(row) Then SelectedItems.Add(row)
        End Sub

        ''' <summary>
        ''' The handle of the first row whose field holds the value, or Integer.MinValue (no row).
        ''' </summary>
        Public Function FindRowByValueAsync(fieldName As String, value As Object) As System.Threading.Tasks.Task(Of Integer)
            Dim items = Rows
            Dim handle = 0
            If items IsNot Nothing Then
                For Each row In items
                    ' The field is read only as a public property of the row's type, by
                    ' case-sensitive name. DataRowView rows or dictionary rows, which the
                    ' DevExpress grid reads through property descriptors, therefore never match.
                    Dim field = If(row Is Nothing, Nothing, row.GetType().GetProperty(fieldName))
                    If field IsNot Nothing AndAlso Object.Equals(field.GetValue(row), value) Then Return System.Threading.Tasks.Task.FromResult(handle)
                    handle += 1
                Next
            End If
            Return System.Threading.Tasks.Task.FromResult(Integer.MinValue)
        End Function

        Public Function GetSelectedRowHandles() As Integer()
            Dim rows = Me.Rows
            If rows Is Nothing Then Return New Integer() {}
            Return SelectedItems.Cast(Of Object)().Select(Function(item) rows.IndexOf(item)).Where(Function(handle) handle >= 0).ToArray()
        End Function

        ''' <summary>
        ''' The stand-in draws no cells, so there is no text to give.
        ''' </summary>
        Public Function GetFocusedRowCellDisplayText(column As ColumnBase) As String
            Return String.Empty
        End Function

        Public Sub ClearSorting()
            SortInfo.Clear()
            For Each column In Columns
                column.SortOrder = ColumnSortOrder.None
            Next
        End Sub

        Protected Overrides ReadOnly Property LogicalChildren As IEnumerator
            Get
                Return If(_view Is Nothing, Enumerable.Empty(Of Object)(), {_view}).GetEnumerator()
            End Get
        End Property

        Private Shared Sub OnCurrentItemChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            DirectCast(d, GridControl).OnCurrentItemChanged(e.OldValue, e.NewValue)
        End Sub

        Private Sub OnCurrentItemChanged(oldItem As Object, newItem As Object)
            RaiseEvent CurrentItemChanged(Me, New CurrentItemChangedEventArgs(oldItem, newItem))
        End Sub
    End Class

    Public Class GridSortInfo
    End Class

    Public Class GridSummaryItem
    End Class

    ''' <summary>
    ''' Commands of a view; public and settable, so a view can replace them with its own.
    ''' </summary>
    Public Class DataViewCommandsBase
        Public Property ShowFilterEditor As ICommand
        Public Property ShowColumnChooser As ICommand
    End Class

    Public Class DataProviderBase
        Public Property AutoExpandAllGroups As Boolean
    End Class

    Public Delegate Sub FilterEditorEventHandler(sender As Object, e As FilterEditorEventArgs)

    Public Class FilterEditorEventArgs
        Inherits RoutedEventArgs

        Public Sub New(view As DataViewBase, filterControl As FilterControl)
            MyBase.New(DataViewBase.FilterEditorCreatedEvent, view)
            Me.FilterControl = filterControl
        End Sub

        Public ReadOnly Property FilterControl As FilterControl
    End Class

    ''' <summary>
    ''' A view of a data control: focus, column chooser, menus, filter editor and search control.
    ''' </summary>
    Public MustInherit Class DataViewBase
        Inherits Control

        Public Shared ReadOnly SearchControlProperty As DependencyProperty = DependencyProperty.Register("SearchControl", GetType(GridSearchControl), GetType(DataViewBase))
        Public Shared ReadOnly FilterEditorCreatedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("FilterEditorCreated", RoutingStrategy.Direct, GetType(FilterEditorEventHandler), GetType(DataViewBase))

        Public Custom Event FilterEditorCreated As FilterEditorEventHandler
            AddHandler(value As FilterEditorEventHandler)
                [AddHandler](FilterEditorCreatedEvent, value)
            End AddHandler
            RemoveHandler(value As FilterEditorEventHandler)
                [RemoveHandler](FilterEditorCreatedEvent, value)
            End RemoveHandler
            RaiseEvent(sender As Object, e As FilterEditorEventArgs)
            End RaiseEvent
        End Event

        ''' <summary>
        ''' Focuses the first row.
        ''' </summary>
        Public Sub MoveFirstRow()
            ' FocusedRowHandle is a plain property here, so this sets 0 even when there are no
            ' rows. Unlike DevExpress, the change raises no notification and does not move
            ' CurrentItem.
            FocusedRowHandle = 0
        End Sub

        Public Property DataControl As DataControlBase
        Public ReadOnly Property Commands As New DataViewCommandsBase
        Public ReadOnly Property DataProviderBase As New DataProviderBase
        Public ReadOnly Property ColumnMenuCustomizations As New ObservableCollection(Of IBarManagerControllerAction)
        Public ReadOnly Property RowCellMenuCustomizations As New ObservableCollection(Of IBarManagerControllerAction)
        Public ReadOnly Property MRUFilters As New ObservableCollection(Of CriteriaOperatorInfo)
        Public Property ColumnChooserState As DefaultColumnChooserState = New DefaultColumnChooserState()
        Public Property IsColumnChooserVisible As Boolean
        Public Property IsLockUpdateColumnsLayout As Boolean

        Public Property ColumnHeaderTemplate As DataTemplate
        Public Property FocusedRowHandle As Integer

        Public Property SearchControl As GridSearchControl
            Get
                Return DirectCast(GetValue(SearchControlProperty), GridSearchControl)
            End Get
            Set(value As GridSearchControl)
                SetValue(SearchControlProperty, value)
            End Set
        End Property

        Public Sub ShowColumnChooser()
            ' Only the flag changes here; no column chooser window opens, unlike in the DevExpress
            ' view.
            IsColumnChooserVisible = True
        End Sub

        Public Sub HideColumnChooser()
            IsColumnChooserVisible = False
        End Sub

        ''' <summary>
        ''' The stand-in draws nothing, so it prints nothing.
        ''' </summary>
        Public Sub ShowPrintPreviewDialog(owner As Window)
        End Sub

        ''' <summary>
        ''' The stand-in draws nothing, so it exports nothing.
        ''' </summary>
        Public Sub ExportToXlsx(filePath As String)
        End Sub

        ''' <summary>
        ''' The column a command parameter names, when it is one.
        ''' </summary>
        Protected Function GetColumnByCommandParameter(commandParameter As Object) As ColumnBase
            Return TryCast(commandParameter, ColumnBase)
        End Function

        Protected Overridable Sub OnDataChanged(rebuildVisibleColumns As Boolean)
        End Sub

        Protected Overridable Sub UpdateGridControlColumnProvider()
        End Sub
    End Class

    Public MustInherit Class GridViewBase
        Inherits DataViewBase

        Public ReadOnly Property Grid As GridControl
            Get
                Return TryCast(DataControl, GridControl)
            End Get
        End Property

        ''' <summary>
        ''' The grid's visible columns in their visible order.
        ''' </summary>
        Public ReadOnly Property VisibleColumns As IList(Of ColumnBase)
            Get
                If Grid Is Nothing Then Return New List(Of ColumnBase)()
                ' DevExpress gives hidden columns a VisibleIndex of -1 and keeps the index in step
                ' with Visible. Nothing does that here, so visible columns still at the default -1
                ' sort ahead of the rest.
                Return Grid.Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex).Cast(Of ColumnBase)().ToList()
            End Get
        End Property

        ''' <summary>
        ''' Filter columns are created per grid column for the filter editor.
        ''' </summary>
        Protected Overridable Function CreateFilterColumn(column As ColumnBase, useDomainDataSourceRestrictions As Boolean, useWcfSource As Boolean) As GridFilterColumn
            Return New GridFilterColumn(column, useDomainDataSourceRestrictions, useWcfSource)
        End Function
    End Class

    Public Delegate Sub RowDoubleClickEventHandler(sender As Object, e As RowDoubleClickEventArgs)

    Public Class RowDoubleClickEventArgs
        Inherits RoutedEventArgs

        Public ReadOnly Property ChangedButton As MouseButton
    End Class

    Public Class TableViewHitInfo
        Public Property Column As ColumnBase
        Public Property InRow As Boolean
        Public Property InRowCell As Boolean
    End Class

    Public Class TableView
        Inherits GridViewBase

        Public Property AutoWidth As Boolean

        Public Event RowDoubleClick As RowDoubleClickEventHandler

        ''' <summary>
        ''' The stand-in draws no rows, so nothing is ever hit.
        ''' </summary>
        Public Function CalcHitInfo(element As DependencyObject) As TableViewHitInfo
            Return New TableViewHitInfo()
        End Function
    End Class

    ''' <summary>
    ''' A column. Hiding it calls OnVisibleChanged.
    ''' </summary>
    Public MustInherit Class ColumnBase
        Inherits FrameworkContentElement
        Implements IDataColumnInfo

        Public Shared ReadOnly VisibleProperty As DependencyProperty = DependencyProperty.Register("Visible", GetType(Boolean), GetType(ColumnBase), New PropertyMetadata(True, AddressOf OnVisiblePropertyChanged))

        Public Property Header As Object
        Public Property FieldName As String Implements IDataColumnInfo.FieldName
        Public Property Width As Double = Double.NaN
        Public Property MinWidth As Double
        Public Property VisibleIndex As Integer = -1
        Public Property SortOrder As ColumnSortOrder
        Public Property AllowSorting As DefaultBoolean
        Public Property AllowPrinting As Boolean = True
        Public Property AllowSearchPanel As DefaultBoolean
        Public Property ShowInColumnChooser As Boolean = True
        Public Property ActualHeaderWidth As Double = Double.NaN

        Public Property Visible As Boolean
            Get
                Return CBool(GetValue(VisibleProperty))
            End Get
            Set(value As Boolean)
                SetValue(VisibleProperty, value)
            End Set
        End Property

        Protected Overridable Sub OnVisibleChanged()
        End Sub

        Private Shared Sub OnVisiblePropertyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            DirectCast(d, ColumnBase).OnVisibleChanged()
        End Sub
    End Class

    Public Class GridColumn
        Inherits ColumnBase
    End Class

    ''' <summary>
    ''' Keeps the search text; each change rebuilds the filter criteria.
    ''' </summary>
    Public Class GridSearchControl
        Inherits Control

        Public Shared ReadOnly ViewProperty As DependencyProperty = DependencyProperty.Register("View", GetType(DataViewBase), GetType(GridSearchControl))
        Public Shared ReadOnly SearchTextProperty As DependencyProperty = DependencyProperty.Register("SearchText", GetType(String), GetType(GridSearchControl), New PropertyMetadata(Nothing, AddressOf OnSearchTextChanged))

        Public Property View As DataViewBase
            Get
                Return DirectCast(GetValue(ViewProperty), DataViewBase)
            End Get
            Set(value As DataViewBase)
                SetValue(ViewProperty, value)
            End Set
        End Property

        Public Property SearchText As String
            Get
                Return DirectCast(GetValue(SearchTextProperty), String)
            End Get
            Set(value As String)
                SetValue(SearchTextProperty, value)
            End Set
        End Property

        Public Property FilterCriteria As CriteriaOperator

        ''' <summary>
        ''' Applies the current search text again.
        ''' </summary>
        Public Sub UpdateColumnProvider()
            UpdateFilterCriteria()
        End Sub

        ''' <summary>
        ''' The base body is empty, so FilterCriteria changes only in a subclass that overrides
        ''' this, whereas the DevExpress control builds the search criteria itself.
        ''' </summary>
        Protected Overridable Sub UpdateFilterCriteria()
        End Sub

        Private Shared Sub OnSearchTextChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            DirectCast(d, GridSearchControl).UpdateFilterCriteria()
        End Sub
    End Class

    Public Class GridFilterColumn
        Inherits FilterColumn

        Public Sub New(column As ColumnBase, useDomainDataSourceRestrictions As Boolean, useWcfSource As Boolean)
            FieldName = column?.FieldName
        End Sub
    End Class

    Public Class FilterPanelControl
        Inherits FilterPanelControlBase
    End Class

    Public Interface ISupportDragDropColumnHeader
        Inherits ISupportDragDrop
    End Interface

    Public Class BaseGridHeader
        Inherits ContentControl
    End Class

    Public Class GridColumnHeader
        Inherits BaseGridHeader
        Implements ISupportDragDropColumnHeader

        Protected Overridable Sub UpdateHeaderContainer()
        End Sub
    End Class

    Public Class ColumnHeaderDockPanel
        Inherits DockPanel
    End Class

    Public Class RowData
        Public Property IsSelected As Boolean
    End Class

    Public Class LightweightCellEditor
        Inherits ContentControl

        Public Property RowData As RowData
    End Class

    Public Enum FilterByColumnsMode
        [Default]
    End Enum

    ''' <summary>
    ''' The columns search runs over, attached to a data control.
    ''' </summary>
    Public Class GridControlColumnProviderBase
        Inherits DependencyObject

        Public Shared ReadOnly ColumnProviderProperty As DependencyProperty = DependencyProperty.RegisterAttached("ColumnProvider", GetType(GridControlColumnProviderBase), GetType(GridControlColumnProviderBase))

        Public Shared Sub SetColumnProvider(element As DependencyObject, value As GridControlColumnProviderBase)
            element.SetValue(ColumnProviderProperty, value)
        End Sub

        Public Property DataControlBase As DataControlBase
        Public Property FilterByColumnsMode As FilterByColumnsMode
        Public Property AllowColumnsHighlighting As Boolean = True
        Public Property AllowTextHighlighting As Boolean = True
        Public Property AllowGridExtraFilter As Boolean = True
        Public ReadOnly Property Columns As IList = New List(Of ColumnBase)

        ''' <summary>
        ''' The stand-in searches no columns.
        ''' </summary>
        Protected Sub UpdateColumnNameCollection()
        End Sub
    End Class
End Namespace

Namespace DevExpress.Xpf.Grid.Native
    Public Class GridDragDropElementHelper
        Inherits DragDropElementHelper

        Public Sub New(supportDragDrop As ISupportDragDropColumnHeader, Optional isRelativeMode As Boolean = True)
            MyBase.New(supportDragDrop, isRelativeMode)
        End Sub
    End Class

    ''' <summary>
    ''' Row selection of a view; the stand-in's select-all selects nothing.
    ''' </summary>
    Public Class SelectionStrategyRow
        Public Sub New(view As DataViewBase)
            Me.View = view
        End Sub

        Protected ReadOnly Property View As DataViewBase

        Protected Overridable ReadOnly Property IsServerMode As Boolean
            Get
                ' This is fixed at False here, whereas DevExpress reports whether the data control
                ' runs in server mode.
                Return False
            End Get
        End Property

        Public Overridable Sub SelectAll()
        End Sub
    End Class
End Namespace
