' Subclasses DevExpress grid types to change searching, selection, context menus, grid-menu
' commands, column providers, data refresh and highlighted-text rendering. The search control and
' the selection strategy both read the InfiniteScrolling flag from the view's DataContext, which
' must be an IGridControlViewModel. The TableView constructor uses reflection to place its own
' filter-editor and column-chooser commands into the view's Commands object, so the built-in menu
' entries run the custom actions. A right-click stores the clicked cell's text and whether the
' cell is custom. The context menu it then opens includes a Copy item whose command reads that
' stored state.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Documents
Imports System.Windows.Input
Imports Microsoft.Win32
Imports System.Windows.Controls
Imports DevExpress.Data
Imports DevExpress.Data.Filtering
Imports DevExpress.Utils
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Editors
Imports DevExpress.Xpf.Editors.Filtering
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.Grid.Native
Imports IxbeDor.Classes
Imports IxbeDor.Controls.GridControl.Classes
Imports IxbeDor.Controls.GridControl.Interfaces
Imports IxbeDor.Interfaces
Imports IxbeDor.Services.WindowService.Interfaces
Imports IxbeDor.Services.WindowService.Classes
Imports IxbeDor.Services.WindowService.Enums

Namespace Controls.GridControl.Overrides
Friend Class GridSearchControl
    Inherits DevExpress.Xpf.Grid.GridSearchControl

    ''' <summary>
    ''' Resolves to the TableView class declared below, so the cast throws unless the search control
    ''' belongs to that custom view.
    ''' </summary>
    Private ReadOnly Property TableView() As TableView
        Get
            Return CType(View, TableView)
        End Get
    End Property

    ''' <summary>
    ''' Empty search text clears the filter. Otherwise it builds one OR group with a Contains
    ''' predicate for each searchable column.
    ''' </summary>
    Protected Overrides Sub UpdateFilterCriteria()
        If String.IsNullOrEmpty(SearchText) Then
            If FilterCriteria IsNot Nothing Then
                FilterCriteria = Nothing
            End If
        Else
            Dim groupOperator = New GroupOperator(GroupOperatorType.Or)
            Dim list = CType(TableView, GridViewBase).VisibleColumns
            ' Union adds secret columns even when they are not visible and removes duplicates, so
            ' a visible secret column is searched once. Every column must be a CustomDXGridColumn,
            ' or the cast throws.
            For Each column As CustomDXGridColumn In list.Union(TableView.Grid.Columns.Where(Function(c) CType(c, CustomDXGridColumn).IsSecret))
                ' Only an explicit False excludes a column; Default and True both take part.
                If column.AllowSearchPanel <> DefaultBoolean.False Then
                    Dim property_name As String = Nothing
                    ' The filter property is chosen in order: SearchProperty if set, then
                    ' PreservedName under infinite scrolling, otherwise FiniteScrollingFilterName.
                    If Not String.IsNullOrEmpty(column.SearchProperty) Then
                        property_name = column.SearchProperty
                    Else
                        If CType(TableView.DataContext, IGridControlViewModel).InfiniteScrolling Then
                            property_name = column.PreservedName
                        Else
                            property_name = column.FiniteScrollingFilterName
                        End If
                    End If

                    If column.SearchStringConverts Is Nothing Then
                        Dim functionOperator As New FunctionOperator(FunctionOperatorType.Contains, New OperandProperty(property_name), New OperandValue(SearchText))
                        groupOperator.Operands.Add(functionOperator)
                    Else
                        ' The search text is matched case-insensitively against each display key,
                        ' and the mapped value is searched for instead. Example: with keys
                        ' "Active"→1 and "Inactive"→0, the text "act" matches both keys and yields
                        ' Contains(prop,1) OR Contains(prop,0). When no key matches, the column
                        ' adds nothing.
                        For Each convert As KeyValuePair(Of String, Object) In column.SearchStringConverts
                            If convert.Key.ToLower.Contains(SearchText.ToLower) Then
                                Dim functionOperator As New FunctionOperator(FunctionOperatorType.Contains, New OperandProperty(property_name), New OperandValue(convert.Value))
                                groupOperator.Operands.Add(functionOperator)
                            End If
                        Next
                    End If
                End If
            Next

            FilterCriteria = groupOperator
        End If
    End Sub
End Class

''' <summary>
''' Reports client mode to the base strategy, and disables select-all whenever the view model uses
''' infinite scrolling.
''' </summary>
Friend Class SelectionStrategyRow
    Inherits DevExpress.Xpf.Grid.Native.SelectionStrategyRow

    Public Sub New(ByVal view As GridViewBase)
        MyBase.New(view)
    End Sub

    Protected Overrides ReadOnly Property IsServerMode() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub SelectAll()
        ' The DataContext must be an IGridControlViewModel, or this cast throws.
        If CType(view.DataContext, IGridControlViewModel).InfiniteScrolling Then
            Return
        End If

        MyBase.SelectAll()
    End Sub
End Class

''' <summary>
''' This TableView implements several features that should
''' be provided either by the GridControl infrastructure 
''' or the underlying DevExpress products.
''' </summary>
''' <remarks>
''' Unfortunately, WPF does not allow GridControl to be
''' derived from.
''' </remarks>
Friend Class TableView
    Inherits DevExpress.Xpf.Grid.TableView
        
    ''' <summary>
    ''' Looked up on the data control's runtime type on first use and cached for later calls.
    ''' </summary>
    Private _getFilterColumnFromGridColumn As MethodInfo
    Private _windowService As IWindowService = New IxbeDor.Services.WindowService.WindowService()
    Private _buttonProvider As IDialogButtonProvider

    Private _constantRowMenuItems As IEnumerable(Of IContextMenuItem)

    ''' <summary>
    ''' Written by the right-click handler and read by the copy command's execute and can-execute
    ''' methods.
    ''' </summary>
    Private CurrentCopyText As String
    Private CurrentColumnIsCustom As Boolean

    #Region "Initialize methods"

    Private Function GetFilterColumnFromGridColumn(ByVal column As ColumnBase) As FilterColumn
        If _getFilterColumnFromGridColumn Is Nothing Then
            _getFilterColumnFromGridColumn = DataControl.GetType().GetMethod("GetFilterColumnFromGridColumn", BindingFlags.NonPublic Or BindingFlags.Instance)
        End If
        Return CType(_getFilterColumnFromGridColumn.Invoke(DataControl, {column}), FilterColumn)
    End Function
            
    ''' <summary>
    ''' The menu is opened hidden at the mouse point, relative to the clicked element, and made
    ''' visible only after its style and items are set. View-model items come first, then a
    ''' separator only if there were any, then the three fixed items, so the menu always has at
    ''' least three entries.
    ''' </summary>
    Private Sub GenerateContextMenu(ByVal sender As Object)
        Dim source_element As UIElement = CType(sender, UIElement)

        If source_element IsNot Nothing Then
            Dim mouse_point As Point = Mouse.GetPosition(source_element)

            Dim cm As New ContextMenu()
            cm.IsOpen = True
            cm.Placement = System.Windows.Controls.Primitives.PlacementMode.Relative
            cm.PlacementTarget = source_element
            cm.HorizontalOffset = mouse_point.X
            cm.VerticalOffset = mouse_point.Y
            cm.Visibility = System.Windows.Visibility.Hidden
            Dim vm As IGridControlViewModel = TryCast(DataContext, IGridControlViewModel)
            Dim items As List(Of IContextMenuItem) = New List(Of IContextMenuItem)()
            If vm IsNot Nothing AndAlso vm.RowMenuItems IsNot Nothing Then
                items.AddRange(vm.RowMenuItems)
            End If

            If items.Count > 0 Then
                items.Add(New ContextMenuSeparator())
            End If

            items.AddRange(ConstantRowMenuItems)

            cm.ItemContainerStyle = TryCast(TryFindResource("GridControl.ContextMenuItemStyle"), Style)
            cm.ItemsSource = ContextMenuHelper.Sanitize(items)
            cm.Visibility = System.Windows.Visibility.Visible
        End If
    End Sub

    #End Region

    #Region "To show context menu"

    ''' <summary>
    ''' A click in a cell records whether that column has custom content and, if it does not, the
    ''' cell's display text. A click in a row outside any cell clears the text. A click anywhere
    ''' else opens no menu.
    ''' </summary>
    Private Sub TableView_MouseRightButtonUp(ByVal sender As Object,
                                             ByVal e As MouseButtonEventArgs) Handles Me.MouseRightButtonUp
        Dim hti As TableViewHitInfo = CalcHitInfo(CType(e.OriginalSource, DependencyObject))
        Dim generate_menu As Boolean = False

        If hti.InRowCell Then
            generate_menu = True
            Dim column As CustomDXGridColumn = CType(hti.Column, CustomDXGridColumn)
            Me.CurrentColumnIsCustom = column.HasCustomContent
            If Not Me.CurrentColumnIsCustom Then
                Try
                    ' The text is read from the focused row's cell in the clicked column. Any
                    ' exception leaves the text empty, which disables Copy Cell Text.
                    Me.CurrentCopyText = Me.Grid.GetFocusedRowCellDisplayText(hti.Column)
                Catch ex As Exception
                    Me.CurrentCopyText = String.Empty
                End Try
            End If
        ElseIf hti.InRow Then
            generate_menu = True
            ' CurrentColumnIsCustom keeps its value from the previous click, but the empty text
            ' alone is enough to disable copying.
            Me.CurrentCopyText = String.Empty
        End If

        If generate_menu Then
            GenerateContextMenu(sender)
        End If
    End Sub

    #End Region

    #Region "GridMenu Commands"

    ''' <summary>
    ''' These command fields are initialized before the constructor body runs, so the constructor
    ''' can install them into Commands.
    ''' </summary>
    Private _showColumnChooserCommand As IPermissionCommand =
        New RelayCommand(AddressOf ShowColumnChooserAction, Nothing, Nothing, False, Nothing)
    
    Public ReadOnly Property ShowColumnChooserCommand() As IPermissionCommand
        Get
            Return Me._showColumnChooserCommand
        End Get
    End Property

    Private Sub ShowColumnChooserAction(ByVal param As Object)
        ' Centres the chooser inside the view. For example, an 800-wide view and a 200-wide
        ' chooser give X = 400 - 100 = 300.
        ColumnChooserState = New ColumnChooserState() With {.Location = New Point(Me.ActualWidth / 2 - ColumnChooserState.Size.Width / 2, Me.ActualHeight / 2 - ColumnChooserState.Size.Height / 2)}
        ShowColumnChooser()
    End Sub

    Private _hideColumnChooserCommand As IPermissionCommand =
        New RelayCommand(AddressOf HideColumnChooserAction, Nothing, Nothing, False, Nothing)

    Public ReadOnly Property HideColumnChooserCommand() As IPermissionCommand
        Get
            Return Me._hideColumnChooserCommand
        End Get
    End Property

    Private Sub HideColumnChooserAction(ByVal param As Object)
        HideColumnChooser()
    End Sub

    Private _showFilterEditorCommand As IPermissionCommand =
        New RelayCommand(AddressOf ShowFilterEditorAction, Nothing, Nothing, False, Nothing)

    Public ReadOnly Property ShowFilterEditorCommand() As IPermissionCommand
        Get
            Return Me._showFilterEditorCommand
        End Get
    End Property

    ''' <summary>
    ''' Builds a borderless 693x349 filter control for the column resolved from the parameter.
    ''' Listeners get a chance to handle it first; otherwise it is shown in a modal dialog with
    ''' APPLY and CANCEL.
    ''' </summary>
    Private Sub ShowFilterEditorAction(ByVal param As Object)
        Dim column As ColumnBase = GetColumnByCommandParameter(param)
        Dim filterControl As New DevExpress.Xpf.Editors.Filtering.FilterControl() With {.ShowBorder=False, .SupportDomainDataSource=DataControl.SupportDomainDataSource,
            .DefaultColumn=GetFilterColumnFromGridColumn(column), .SourceControl=DataControl.FilteredComponent, .FlowDirection=FlowDirection, .Height=349, .Width=693}

        If param Is Nothing Then
            ' Without a column parameter, the editor is bound two-way to the grid's
            ' FilterCriteria.
            filterControl.SetBinding(DevExpress.Xpf.Editors.Filtering.FilterControl.FilterCriteriaProperty, New Binding() With {.Source=DataControl, .Path=New PropertyPath("FilterCriteria"), .Mode=BindingMode.TwoWay})
        End If

        filterControl.SetBinding(DevExpress.Xpf.Editors.Filtering.FilterControl.ShowOperandTypeIconProperty, New Binding() With {.Source=Me, .Path=New PropertyPath("FilterEditorShowOperandTypeIcon")})

        Dim e As RoutedEventArgs = New FilterEditorEventArgs(Me, filterControl) With {.RoutedEvent=DataViewBase.FilterEditorCreatedEvent}
        MyBase.RaiseEvent(e)
        ' A FilterEditorCreated handler that sets Handled takes over, and no dialog is shown.
        If e.Handled Then
            Return
        End If

        Dim window_control As System.Windows.Controls.Control = New IxbeDor.Controls.GridControl.Views.FilterControl() With {.Content=filterControl}

        Dim result As IxbeDor.Services.WindowService.Enums.DialogResult =
            WindowService.ShowModal(New Object(), window_control, "Filter Editor", ButtonProvider, False)

        ' Only APPLY (mapped to Save) copies the editor's criteria to the grid.
        If result = IxbeDor.Services.WindowService.Enums.DialogResult.Save Then
            Grid.FilterCriteria = filterControl.ActualFilterCriteria
        End If
    End Sub

#End Region

    Private _clearFilterCommand As IPermissionCommand =
        New RelayCommand(AddressOf ClearFilterAction, Nothing, Nothing, False, Nothing)

    Public ReadOnly Property ClearFilterCommand() As IPermissionCommand
        Get
            Return Me._clearFilterCommand
        End Get
    End Property

    Private Sub ClearFilterAction(ByVal param As Object)
        Grid.FilterCriteria = Nothing
    End Sub

    Private _clearSortingCommand As IPermissionCommand =
        New RelayCommand(AddressOf ClearSortingAction, Nothing, Nothing, False, Nothing)

    Public ReadOnly Property ClearSortingCommand() As IPermissionCommand
        Get
            Return Me._clearSortingCommand
        End Get
    End Property

    Private Sub ClearSortingAction(ByVal param As Object)
        Grid.ClearSorting()
    End Sub

    Private _copyCellTextCommand As IPermissionCommand =
        New RelayCommand(AddressOf CopyCellTextAction, AddressOf CanCopyCellText)

    Public ReadOnly Property CopyCellTextCommand() As IPermissionCommand
        Get
            Return Me._copyCellTextCommand
        End Get
    End Property

    Private Sub CopyCellTextAction(ByVal param As Object)
        Clipboard.SetText(Me.CurrentCopyText)
    End Sub

    ''' <summary>
    ''' Copy is enabled only for a non-custom column with non-empty captured text.
    ''' </summary>
    Private Function CanCopyCellText(ByVal param As Object) As Boolean
        Return Not CurrentColumnIsCustom AndAlso Not String.IsNullOrEmpty(Me.CurrentCopyText)
    End Function

    Private _printListCommand As IPermissionCommand =
        New RelayCommand(AddressOf PrintListAction, Nothing, Nothing, False, Nothing)

    Public ReadOnly Property PrintListCommand() As IPermissionCommand
        Get
            Return Me._printListCommand
        End Get
    End Property

    Private Sub PrintListAction(ByVal param As Object)
        ShowPrintPreviewDialog(Nothing)
    End Sub

    Private _exportToExcelCommand As IPermissionCommand =
        New RelayCommand(AddressOf ExportToExcelAction, Nothing, Nothing, False, Nothing)

    Public ReadOnly Property ExportToExcelCommand() As IPermissionCommand
        Get
            Return Me._exportToExcelCommand
        End Get
    End Property

    Private Sub ExportToExcelAction(ByVal param As Object)
        Dim dlg = New SaveFileDialog() With {.DefaultExt=".xlsx", .Filter="Excel document (.xlsx)|*.xlsx"}
        Dim result = dlg.ShowDialog()
        ' ShowDialog returns Nothing or False when the dialog is cancelled, and nothing is
        ' exported then.
        If result.HasValue AndAlso result.Value Then
            ExportToXlsx(dlg.FileName)
        End If
    End Sub

    #Region "TextEditor"

    ''' <summary>
    ''' These reflection handles for non-public DataViewBase members are resolved once for the type
    ''' and used by OnDataChanged.
    ''' </summary>
    Private Shared ReadOnly _rebuildVisibleColumnsInfo As MethodInfo =
        GetType(DataViewBase).GetMethod("RebuildVisibleColumns", BindingFlags.NonPublic Or BindingFlags.Instance)

    Private Shared ReadOnly _updateColumnsViewInfoInfo As MethodInfo =
        GetType(DataViewBase).GetMethod("UpdateColumnsViewInfo", BindingFlags.NonPublic Or BindingFlags.Instance)

    Private Shared ReadOnly _updateFilterPanelInfo As MethodInfo =
        GetType(DataViewBase).GetMethod("UpdateFilterPanel", BindingFlags.NonPublic Or BindingFlags.Instance)

    Private Shared ReadOnly _searchPanelColumnProviderInfo As PropertyInfo =
        GetType(DataViewBase).GetProperty("SearchPanelColumnProvider", BindingFlags.NonPublic Or BindingFlags.Instance)

    Private Shared ReadOnly ShowFilterEditorPropertyInfo As PropertyInfo =
        GetType(DataViewCommandsBase).GetProperty("ShowFilterEditor", BindingFlags.Public Or BindingFlags.Instance)

    Private Shared ReadOnly ShowColumnChooserPropertyInfo As PropertyInfo =
        GetType(DataViewCommandsBase).GetProperty("ShowColumnChooser", BindingFlags.Public Or BindingFlags.Instance)

    ''' <summary>
    ''' Replaces the built-in ShowFilterEditor and ShowColumnChooser commands on this view's
    ''' Commands object with the custom commands.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        
        ShowFilterEditorPropertyInfo.SetValue(Commands, Me.ShowFilterEditorCommand)
        ShowColumnChooserPropertyInfo.SetValue(Commands, Me.ShowColumnChooserCommand)
    End Sub

    Private ReadOnly Property WindowService As IWindowService
        Get
            Return _windowService
        End Get
    End Property

    ''' <summary>
    ''' Created on first use. APPLY maps to Save and CANCEL to Cancel, which the filter editor
    ''' checks after its dialog closes.
    ''' </summary>
    Private ReadOnly Property ButtonProvider As IDialogButtonProvider
        Get
            If _buttonProvider Is Nothing Then
                _buttonProvider = ButtonProviderGenerator.Generate({"APPLY", "CANCEL"},
                                                                   {IxbeDor.Services.WindowService.Enums.DialogResult.Save, IxbeDor.Services.WindowService.Enums.DialogResult.Cancel})
            End If
            Return _buttonProvider
        End Get
    End Property

    ''' <summary>
    ''' Built once per view and appended after any view-model items on each right-click.
    ''' </summary>
    Private ReadOnly Property ConstantRowMenuItems As IEnumerable(Of IContextMenuItem)
        Get
            If _constantRowMenuItems Is Nothing Then
                _constantRowMenuItems = New IContextMenuItem() {
                    New ContextMenuItem("Copy Cell Text", CopyCellTextCommand, Nothing, False, IContextMenuItem.SubItemSelectionMode.None),
                    New ContextMenuItem("Print List", PrintListCommand, Nothing, False, IContextMenuItem.SubItemSelectionMode.None),
                    New ContextMenuItem("Export to Excel", ExportToExcelCommand, Nothing, False, IContextMenuItem.SubItemSelectionMode.None)
                }
            End If
            Return _constantRowMenuItems
        End Get
    End Property

    ''' <summary>
    ''' Does nothing until a DataControl exists. Otherwise it installs a provider with the default
    ''' filter-by-columns mode and column highlighting turned off.
    ''' </summary>
    Protected Overrides Sub UpdateGridControlColumnProvider()
        If Me.DataControl Is Nothing Then
            Return
        End If
        Dim columnProvider As GridControlColumnProvider = New GridControlColumnProvider()
        columnProvider.FilterByColumnsMode = FilterByColumnsMode.Default
        columnProvider.AllowColumnsHighlighting = False
        GridControlColumnProviderBase.SetColumnProvider(Me.DataControl, columnProvider)
    End Sub

    ''' <summary>
    ''' Copies the grid's AutoExpandAllGroups to the data provider. It rebuilds visible columns only
    ''' when asked and when the layout is not locked, then always refreshes the filter panel and the
    ''' search panel's columns.
    ''' </summary>
    Protected Overrides Sub OnDataChanged(ByVal rebuildVisibleColumns As Boolean)
        Me.DataProviderBase.AutoExpandAllGroups = Me.Grid.AutoExpandAllGroups

        If rebuildVisibleColumns AndAlso Not Me.IsLockUpdateColumnsLayout Then

            _rebuildVisibleColumnsInfo.Invoke(Me, Nothing)
            ' Runs after the rebuild so the view info is computed from the rebuilt column set.
            _updateColumnsViewInfoInfo.Invoke(Me, {False})

        End If

        _updateFilterPanelInfo.Invoke(Me, Nothing)


        ' Skipped when the search panel provider is missing or of another type.
        Dim columnProvider As GridControlColumnProvider = TryCast(_searchPanelColumnProviderInfo.GetValue(Me), GridControlColumnProvider)

        If columnProvider IsNot Nothing Then

            columnProvider.UpdateColumns()

        End If
    End Sub

    #End Region

    Protected Overrides Function CreateFilterColumn(ByVal column As ColumnBase, ByVal useDomainDataSourceRestrictions As Boolean, ByVal useWcfSource As Boolean) As DevExpress.Xpf.Grid.GridFilterColumn
        Return New GridFilterColumn(column, useDomainDataSourceRestrictions, useWcfSource)
    End Function
End Class

Friend Class TextEditStyleSettings
    Inherits DevExpress.Xpf.Editors.TextEditStyleSettings

    ''' <summary>
    ''' Builds the run for a highlighted fragment. Custom foreground and weight apply only to cells
    ''' in unselected rows. Family, size and style fall back to the editor's own values when no
    ''' highlight value is set. The editor must be an InplaceBaseEdit, or the cast throws.
    ''' </summary>
    Protected Overrides Function CreateInlineForHighlighting(ByVal editor As FrameworkElement, ByVal text As String) As Inline
        Dim inplaceBaseEdit As InplaceBaseEdit = CType(editor, InplaceBaseEdit)
        Dim cellEditor As LightweightCellEditor = HelperFunctions.TryFindParent(Of LightweightCellEditor)(inplaceBaseEdit, True)
        Dim foreground = TextElement.GetForeground(inplaceBaseEdit)
        Dim fontWeight = TextElement.GetFontWeight(inplaceBaseEdit)

        ' When no LightweightCellEditor ancestor is found, the editor's own foreground and weight
        ' are kept.
        If cellEditor IsNot Nothing AndAlso Not cellEditor.RowData.IsSelected Then
            If Me.HighlightedTextForeground IsNot Nothing Then
                foreground = Me.HighlightedTextForeground
            End If

            If Me.HighlightedFontWeight.HasValue Then
                fontWeight = Me.HighlightedFontWeight.Value
            End If
        End If

        Return New Run() With {.Text = text,
                               .Foreground = foreground,
                               .FontWeight = fontWeight,
                               .FontFamily = If(Me.HighlightedFontFamily, TextElement.GetFontFamily(editor)),
                               .FontSize = If(Me.HighlightedFontSize, TextElement.GetFontSize(editor)),
                               .FontStyle = If(Me.HighlightedFontStyle, TextElement.GetFontStyle(editor))}
    End Function

End Class

End Namespace
