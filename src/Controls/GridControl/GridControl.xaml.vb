Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports DevExpress.Utils
Imports DevExpress.Data
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Grid
Imports IxbeDor.Classes
Imports IxbeDor.Controls.GridControl.Classes
Imports IxbeDor.Controls.GridControl.Enums
Imports IxbeDor.Controls.GridControl.Interfaces
Imports IxbeDor.Controls.GridControl.Overrides
Imports IxbeDor.Interfaces
Imports Microsoft.Win32

Namespace Controls.GridControl
Public Class GridControl
    Implements IDisposable

    ''' <summary>
    ''' Columns of view models that have been replaced, keyed by the model's Guid, kept until the
    ''' window closes so their layout can be saved.
    ''' </summary>
    Private _columnContainer As New Generic.Dictionary(Of Guid, List(Of CustomDXGridColumn))

    ''' <summary>
    ''' One subkey per view model Guid under HKEY_CURRENT_USER, and below it one subkey per column
    ''' name holding Width, Order and IsVisible.
    ''' </summary>
    Private Const _registrySubKeyFormat As String = "Software\EvvaLin\Client\GridControls\{0}"
    Private Shared ReadOnly _selectionLookup As New Generic.Dictionary(Of Type, Reflection.PropertyInfo)
    Private disposedValue As Boolean
    Private Shared ColumnMenuMappings As Dictionary(Of ColumnMenuItem, RemoveBarItemAndLinkAction)

    Shared Sub New()
        ColumnMenuMappings = New Dictionary(Of ColumnMenuItem, RemoveBarItemAndLinkAction) From {
            {ColumnMenuItem.ColumnChooser, New RemoveBarItemAndLinkAction() With {.ItemName = "ItemColumnChooser"}},
            {ColumnMenuItem.FilterEditor, New RemoveBarItemAndLinkAction() With {.ItemName = "FilterEditor"}}
        }
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Properties"
    ''' <summary>
    ''' The DataContext is converted to IGridControlViewModel; Nothing stays Nothing.
    ''' </summary>
    Private ReadOnly Property ViewModel() As IGridControlViewModel
        Get
            Return DataContext
        End Get
    End Property
#End Region

#Region "Event Handlers"
    Private Sub GridControl_Loaded(sender As Object, e As EventArgs) Handles Me.Loaded
        Dim parentWindow As Window = Window.GetWindow(Me)
        ' Removing before adding keeps a single subscription when Loaded fires more than once, so
        ' columns are saved once per close.
        RemoveHandler parentWindow.Closed, AddressOf ParentWindow_Closed
        AddHandler parentWindow.Closed, AddressOf ParentWindow_Closed
    End Sub

    ''' <summary>
    ''' Persists the column states (widths, visibility, order) of the main grid.
    ''' </summary>
    ''' <remarks>
    ''' Column states are saved per GridControl.Guid in the windows registry (HKEY_CURRENT_USER)
    ''' </remarks>
    Private Sub ParentWindow_Closed(sender As Object, e As EventArgs)
        Using rootKey = RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Default)
            Dim controlGuid As Guid = DirectCast(DataContext, IGridControlViewModel).Guid
            Using controlKey = rootKey.CreateSubKey(String.Format(_registrySubKeyFormat, controlGuid), RegistryKeyPermissionCheck.ReadWriteSubTree)
                For Each column As CustomDXGridColumn In MainGridControl.Columns
                    Using columnKey = controlKey.CreateSubKey(column.Name)
                        ' Width is written as invariant-culture text, or "NaN" for an unmeasured
                        ' column, so it parses back the same under any user culture; a width of
                        ' 120.5 is stored as "120.5", never "120,5".
                        columnKey.SetValue("Width", If(Double.IsNaN(column.ActualHeaderWidth), "NaN", column.ActualHeaderWidth.ToString(CultureInfo.InvariantCulture)))
                        columnKey.SetValue("Order", column.VisibleIndex)
                        columnKey.SetValue("IsVisible", column.Visible)
                    End Using
                Next
            End Using

            ' Columns of earlier view models are written under the Guid they were cached with when
            ' the DataContext changed, so their layout is kept even though the grid no longer
            ' shows them.
            For Each containerGuid In _columnContainer.Keys
                Using controlKey = rootKey.CreateSubKey(String.Format(_registrySubKeyFormat, containerGuid), RegistryKeyPermissionCheck.ReadWriteSubTree)
                    For Each column As CustomDXGridColumn In _columnContainer.Item(containerGuid)
                        Using columnKey = controlKey.CreateSubKey(column.Name)
                            columnKey.SetValue("Width", If(Double.IsNaN(column.ActualHeaderWidth), "NaN", column.ActualHeaderWidth.ToString(CultureInfo.InvariantCulture)))
                            columnKey.SetValue("Order", column.VisibleIndex)
                            columnKey.SetValue("IsVisible", column.Visible)
                        End Using
                    Next
                End Using
            Next
        End Using
        ' The cache is emptied once saved, so a later close does not write the same columns again.
        _columnContainer.Clear()
    End Sub

    ''' <summary>
    ''' Only left-button double clicks run the command, and only when both MayExecute and CanExecute
    ''' allow the selected item.
    ''' </summary>
    Private Sub TableView_RowDoubleClick(sender As Object, e As RowDoubleClickEventArgs)
        If e.ChangedButton <> Input.MouseButton.Left Then Return

        Dim cmd = DirectCast(DataContext, IGridControlViewModel).RowDoubleClickCommand
        If cmd Is Nothing OrElse
            Not cmd.MayExecute(MainGridControl.SelectedItem) OrElse
            Not cmd.CanExecute(MainGridControl.SelectedItem) Then
            Return
        End If
        cmd.Execute(MainGridControl.SelectedItem)
    End Sub

    Private Sub MainGridControl_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles MainGridControl.PropertyChanged
        ' With infinite scrolling the filtered count is left to the view model; only otherwise
        ' does the visible row count stand in for it.
        If ViewModel Is Nothing OrElse ViewModel.InfiniteScrolling Then Return

        If e.PropertyName = "VisibleRowCount" Then
            DirectCast(DataContext, IGridControlViewModel).FilteredItemCount = MainGridControl.VisibleRowCount
        End If
    End Sub

    Private Sub MainGridControl_FilterChanged(sender As Object, e As Windows.RoutedEventArgs) Handles MainGridControl.FilterChanged
        ' After a filter change the selection starts again at the first row, and commands re-query
        ' CanExecute against it.
        MainGridControl.SelectedItems.Clear()
        MainGridControl.SelectItem(0)
        CommandManager.InvalidateRequerySuggested()
    End Sub

    Private Sub MainGridControl_CurrentItemChanged(sender As Object, e As CurrentItemChangedEventArgs) Handles MainGridControl.CurrentItemChanged
        ' This only goes on when the current item moves from a not-loaded placeholder to a loaded
        ' item, that is, when the first real row arrives.
        If e.NewItem Is Nothing OrElse
            TypeOf e.NewItem Is NotLoadedObject OrElse
            Not TypeOf e.OldItem Is NotLoadedObject Then Return

        If MainGridControl.SortInfo.Count > 0 Then
            MainTableView.FocusedRowHandle = 0
        End If
        MainGridControl.SelectItem(0)

        CommandManager.InvalidateRequerySuggested()
    End Sub

    Protected Overrides Sub OnPropertyChanged(e As DependencyPropertyChangedEventArgs)
        If e.Property Is FrameworkElement.DataContextProperty Then
            If Not e.NewValue Is e.OldValue Then
                ' Clearing these bindings before the base call means no grid binding reads the new
                ' DataContext until the columns are rebuilt; ItemsSource is bound again at the
                ' end.
                BindingOperations.ClearBinding(MainGridControl, DataControlBase.ItemsSourceProperty)
                BindingOperations.ClearBinding(MainGridControl, DataControlBase.SelectedItemsProperty)
                BindingOperations.ClearBinding(MainGridControl, ODataServerMode.ServerModeGridHelper.SelectedItemsProperty)
            End If
            MyBase.OnPropertyChanged(e)

            Dim newModel = TryCast(DataContext, IGridControlViewModel)
            Dim oldModel = TryCast(e.OldValue, IGridControlViewModel)
            If newModel Is oldModel Then Return

            If oldModel IsNot Nothing Then
                ' The outgoing model's columns are cached under its Guid before the grid's columns
                ' are cleared, so their widths, order and visibility can still be saved when the
                ' window closes.
                If Not _columnContainer.ContainsKey(oldModel.Guid) Then
                    _columnContainer.Add(oldModel.Guid, New List(Of CustomDXGridColumn))
                Else
                    _columnContainer.Item(oldModel.Guid).Clear()
                End If

                For Each column As CustomDXGridColumn In MainGridControl.Columns
                    _columnContainer.Item(oldModel.Guid).Add(column)
                Next

                If TypeOf oldModel Is IVolatileGridControlViewModel Then RemoveHandler DirectCast(oldModel, IVolatileGridControlViewModel).TargetUpdated, AddressOf ViewModel_TargetUpdated
                RemoveHandler oldModel.ItemDisplayChanged, AddressOf ViewModel_ItemDisplayChanged
            End If
            ' With no new model the outgoing one is let go above, and the grid is left as it is.
            If newModel Is Nothing Then Return

            RemoveHandler newModel.ItemDisplayChanged, AddressOf ViewModel_ItemDisplayChanged
            AddHandler newModel.ItemDisplayChanged, AddressOf ViewModel_ItemDisplayChanged

            MainGridControl.SelectionMode = If(newModel.AllowMultiSelect, MultiSelectMode.Row, MultiSelectMode.None)

            MainGridControl.Columns.Clear()
            Dim properties As IEnumerable(Of Object) = Nothing
            Dim adaptedColumns As New List(Of CustomDXGridColumn)
            ' Without column definitions, every public instance property of the item type becomes
            ' a column; this needs a public Items property whose type has a generic argument, such
            ' as ObservableCollection(Of T).
            If newModel.Columns Is Nothing OrElse newModel.Columns.Count = 0 Then
                ''If no columns defined, add all properties of view model items.
                properties = newModel.GetType.
                    GetProperty("Items", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public).
                    PropertyType.GetGenericArguments()(0).
                    GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
            Else
                ''Convert internal column definitions to DevExpress columns.
                properties = From column In newModel.Columns
                             Order By column.Order
            End If

            Using rootKey = RegistryKey.OpenBaseKey(RegistryHive.CurrentUser, RegistryView.Default)
                Using controlKey = rootKey.CreateSubKey(String.Format(_registrySubKeyFormat, newModel.Guid), RegistryKeyPermissionCheck.ReadWriteSubTree)
                    ' Stored values override the definition's defaults. CreateSubKey creates an
                    ' empty key for a new column, so the defaults passed to GetValue apply the
                    ' first time.
                    For Each prop In properties
                        Dim col As CustomDXGridColumn = ConvertColumnDefinitionToDevExpress(prop)
                        Using columnKey = controlKey.CreateSubKey(col.Name)
                            Try
                                ' A stored "NaN" parses back to Double.NaN, and any unparsable
                                ' value also falls back to NaN, so a bad registry entry only loses
                                ' that width.
                                col.Width = Double.Parse(columnKey.GetValue("Width", col.Width.ToString(CultureInfo.InvariantCulture)).ToString, CultureInfo.InvariantCulture)
                            Catch ex As Exception
                                col.Width = Double.NaN
                            End Try
                            col.Visible = Convert.ToBoolean(columnKey.GetValue("IsVisible", col.Visible))
                            col.VisibleIndex = Convert.ToInt32(columnKey.GetValue("Order", col.VisibleIndex))
                        End Using
                        adaptedColumns.Add(col)
                    Next
                End Using
            End Using

            ' Columns are added in ascending VisibleIndex to restore the saved order; stored
            ' orders 2, 0, 1 add the columns in the order 0, 1, 2.
            adaptedColumns.Sort(Function(x, y) x.VisibleIndex.CompareTo(y.VisibleIndex))
            For Each col In adaptedColumns
                MainGridControl.Columns.Add(col)
            Next

            With DirectCast(MainGridControl.View, DevExpress.Xpf.Grid.TableView)
                .ColumnChooserState = New [Overrides].ColumnChooserState()
                ' AutoWidth is on only when there is exactly one column, so that single column
                ' fills the grid.
                .AutoWidth = properties.Count = 1
            End With

            If TypeOf newModel Is IVolatileGridControlViewModel Then AddHandler DirectCast(newModel, IVolatileGridControlViewModel).TargetUpdated, AddressOf ViewModel_TargetUpdated

            ' Items is bound last, once the columns exist, and OneWay so the grid never writes
            ' back to the view model.
            BindingOperations.SetBinding(MainGridControl, DataControlBase.ItemsSourceProperty, New Binding("Items") With {.Mode = BindingMode.OneWay})
        ElseIf e.Property Is UIElement.IsVisibleProperty Then
            ' The grid's visibility is passed on only to models that implement
            ' IVisibileGridControlViewModel.
            If TypeOf ViewModel Is IVisibileGridControlViewModel Then DirectCast(ViewModel, IVisibileGridControlViewModel).IsVisible = CBool(e.NewValue)
            MyBase.OnPropertyChanged(e)
        Else
            MyBase.OnPropertyChanged(e)
        End If
    End Sub

    Private Sub MainGridControl_SelectionChanged(sender As Object, e As GridSelectionChangedEventArgs) Handles MainGridControl.SelectionChanged
        Dim selectedItems As IList = GetSelection()
        If selectedItems IsNot Nothing Then
            ' The view model's Selection list is rebuilt in full on every change, and not-loaded
            ' placeholder rows are skipped, so only real items reach the view model.
            selectedItems.Clear()
            Dim selectedRows As IEnumerable(Of Integer) = MainGridControl.GetSelectedRowHandles
            If selectedRows IsNot Nothing Then
                For Each index As Integer In selectedRows
                    Dim item As Object = MainGridControl.GetRow(index)
                    If item IsNot Nothing AndAlso Not(TypeOf (item) Is NotLoadedObject) Then selectedItems.Add(item)
                Next
            End If
        End If
    End Sub

    Private Sub PART_FilterPanelMRUComboBox_SelectionChanged(sender As Object, e As Windows.Controls.SelectionChangedEventArgs)
        Dim criteria As CriteriaOperatorInfo = DirectCast(DirectCast(sender, Windows.Controls.ComboBox).SelectedItem, CriteriaOperatorInfo)
        ' A cleared selection picks no filter, so the grid keeps the one it has.
        If criteria Is Nothing Then Return
        MainGridControl.FilterCriteria = criteria.FilterOperator
    End Sub

    Private Sub ViewModel_TargetUpdated()
        SearchBox.Clear()
    End Sub

    Private Sub ColumnHeader_MouseRightButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
        Dim contextLinks As New List(Of IContextMenuItem)

        ''Clear sorting
        If MainGridControl.SortInfo IsNot Nothing AndAlso
            MainGridControl.SortInfo.Count > 0 Then contextLinks.Add(New ContextMenuItem("Clear Sorting", MainTableView.ClearSortingCommand, Nothing, False, IContextMenuItem.SubItemSelectionMode.None))

        ''Column chooser (hide/show)
        If ViewModel.ColumnMenuItems.HasFlag(ColumnMenuItem.ColumnChooser) Then
            If MainTableView.IsColumnChooserVisible Then
                contextLinks.Add(New ContextMenuItem("Hide Column Chooser", MainTableView.HideColumnChooserCommand, Nothing, False, IContextMenuItem.SubItemSelectionMode.None))
            Else
                contextLinks.Add(New ContextMenuItem("Show Column Chooser", MainTableView.ShowColumnChooserCommand, Nothing, False, IContextMenuItem.SubItemSelectionMode.None))
            End If
        End If

        ''Filter Editor
        If ViewModel.ColumnMenuItems.HasFlag(ColumnMenuItem.FilterEditor) Then contextLinks.Add(New ContextMenuItem("Filter Editor", MainTableView.ShowFilterEditorCommand, DirectCast(sender, [Overrides].ColumnHeaderDockPanel).DataContext, False, IContextMenuItem.SubItemSelectionMode.None))

        ''Clear filter
        If Not MainGridControl.FilterCriteria Is Nothing Then contextLinks.Add(New ContextMenuItem("Clear Filter", MainTableView.ClearFilterCommand, Nothing, False, IContextMenuItem.SubItemSelectionMode.None))

        If contextLinks.Count = 0 Then Return

        Dim headerMenu = New ContextMenu()
        headerMenu.PlacementTarget = TryCast(sender, UIElement)

        headerMenu.ItemContainerStyle = TryCast(FindResource("GridControl.ContextMenuItemStyle"), Style)
        headerMenu.ItemsSource = contextLinks
        headerMenu.IsOpen = True
    End Sub

    ''' <summary>
    ''' Refreshes the grid data when the view model's item display has changed.
    ''' </summary>
    Private Sub ViewModel_ItemDisplayChanged()
        MainGridControl.RefreshData()
    End Sub

    Private Sub MainGridControl_EndSorting(sender As Object, e As RoutedEventArgs)
        ''Due to volatile source change, selection handle might not changed. This let the code still remember the record being selected previously.
        ''Therefore, in order to update the record, we need to enforce first selection directly.
        MainGridControl.SelectedItems.Clear()
        MainGridControl.SelectItem(0)
        ' Focus is moved to row 0 as well, so the focused and selected rows agree.
        MainGridControl.View.FocusedRowHandle = 0
        CommandManager.InvalidateRequerySuggested()
    End Sub
#End Region

#Region "IDisposable"

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                ''The ViewModel is still destroyed, yet the view is still referenced through the collection.
                ''Therefore, the GridControl must removed the reference to the ViewModel's event handlers.
                If TypeOf DataContext Is IGridControlViewModel Then RemoveHandler ViewModel.ItemDisplayChanged, AddressOf ViewModel_ItemDisplayChanged

                If TypeOf DataContext Is IVolatileGridControlViewModel Then RemoveHandler DirectCast(DataContext, IVolatileGridControlViewModel).TargetUpdated, AddressOf ViewModel_TargetUpdated
                If TypeOf DataContext Is IDisposable Then DirectCast(DataContext, IDisposable).Dispose()
            End If
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(disposing:=True)
    End Sub

#End Region

#Region "Helpers"
    Private Shared Function ConvertColumnDefinitionToDevExpress(param As Object) As CustomDXGridColumn
        Dim col As CustomDXGridColumn = Nothing
        ' Secret columns are left out of the column chooser, custom-content columns are excluded
        ' from printing, and every defined column is at least 50 wide.
        If TypeOf param Is Classes.GridColumn Then
            Dim column As Classes.GridColumn = DirectCast(param, Classes.GridColumn)
            col = New CustomDXGridColumn(column.PropertyName) With {
                .Header = column.Header,
                .FieldName = column.PropertyName,
                .Width = column.Width,
                .Visible = column.IsDefault,
                .VisibleIndex = column.Order,
                .HasCustomContent = column.CustomContent,
                .MinWidth = 50,
                .ContentAlignment = column.ContentAlignment,
                .AllowSorting = If(column.AllowSorting, DefaultBoolean.True, DefaultBoolean.False),
                .AllowPrinting = Not column.CustomContent,
                .AllowSearchPanel = If(column.AllowSearch, DefaultBoolean.True, DefaultBoolean.False),
                .IsSecret = column.IsSecret,
                .ShowInColumnChooser = Not column.IsSecret,
                .SearchProperty = column.SearchProperty,
                .SearchStringConverts = column.SearchStringConverts}
        ElseIf TypeOf param Is Reflection.PropertyInfo Then
            Dim column As Reflection.PropertyInfo = DirectCast(param, Reflection.PropertyInfo)
            ' Reflected properties always start visible, with automatic width and a header spaced
            ' out from the property name.
            col = New CustomDXGridColumn(column.Name) With {
                .Header = PropertyNameToColumnName(column.Name),
                .FieldName = column.Name,
                .Width = Double.NaN,
                .Visible = True,
                .ContentAlignment = ColumnContentAlignment.Left}
        End If
        Return col
    End Function

    Private Shared Function ConvertMenuItemToWpf(item As IContextMenuItem) As Windows.Controls.MenuItem
        If item.Command IsNot Nothing AndAlso Not item.Command.MayExecute(item.CommandParameter) Then Return Nothing

        Dim wpfItem As New Windows.Controls.MenuItem() With {
            .Header = item.Header,
            .Command = item.Command,
            .CommandParameter = item.CommandParameter}
        If item.Command Is Nothing AndAlso item.Children IsNot Nothing Then
            For Each child In item.Children
                Dim childItem As Windows.Controls.MenuItem = ConvertMenuItemToWpf(child)
                If childItem IsNot Nothing Then
                    wpfItem.Items.Add(childItem)
                End If
            Next
        End If
        Return wpfItem
    End Function

    ''' <summary>
    ''' A space goes before an uppercase letter only when the previous letter is not uppercase:
    ''' "FirstName" gives "First Name", "UserID" gives "User ID" and "IPAddress" stays "IPAddress".
    ''' </summary>
    Private Shared Function PropertyNameToColumnName(propertyName As String) As String
        Dim result As New StringBuilder()
        For i = 0 To propertyName.Length - 1
            If i > 0 AndAlso Char.IsUpper(propertyName(i)) AndAlso Not Char.IsUpper(propertyName(i - 1)) Then result.Append(" ")
            result.Append(propertyName(i))
        Next
        Return result.ToString
    End Function

    Private Function GetSelection() As IList
        If ViewModel Is Nothing Then Return Nothing

        Dim modelType = ViewModel.GetType
        ' The Selection property is looked up once per view model type and shared by all
        ' instances. The model needs a public Selection property that holds an IList.
        If Not _selectionLookup.ContainsKey(modelType) Then _selectionLookup.Add(modelType, modelType.GetProperty("Selection", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public))
        Return DirectCast(_selectionLookup.Item(modelType).GetValue(ViewModel), IList)
    End Function
#End Region
End Class
End Namespace
