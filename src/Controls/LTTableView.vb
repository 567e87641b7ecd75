' Extends the DevExpress grid table view with bindable settings, copy, print and Excel-export
' commands, a trimmed column header menu and an optional restricted set of filter clauses. A
' right-button handler writes the clicked cell's text into CurrentCopyText, and the copy command
' later reads that text. The print and export commands act on whatever view arrives as their
' command parameter, not on the instance that owns them. When a filter editor is created, its
' value-editor hook is attached and then removed when the editor unloads. After its template is
' applied, the view adds itself and its grid to an enclosing maximized tile item.
Imports DevExpress.Utils
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Grid
Imports IxbeDor.Classes
Imports IxbeDor.Controls
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace Controls
    <Obsolete()>
    Public Class LTTableView
        Inherits TableView

#Region "Dependency Properties"
        ''' <summary>
        ''' Only stored and read back here; nothing in this class executes the command.
        ''' </summary>
        Public Shared ReadOnly RefreshCommandProperty As DependencyProperty = _
            DependencyProperty.Register("RefreshCommand", _
                           GetType(ICommand), _
                           GetType(LTTableView), _
                           New PropertyMetadata(Nothing))

        ''' <summary>
        ''' Defaults to True when never set.
        ''' </summary>
        Public Shared ReadOnly ShowRefreshButtonProperty As DependencyProperty = _
            DependencyProperty.Register("ShowRefreshButton", _
                           GetType(Boolean), _
                           GetType(LTTableView), _
                           New PropertyMetadata(True))

        ''' <summary>
        ''' The RowDoubleClickCommand is a command that will get fired after
        ''' a Row DoubleClick event takes place
        ''' </summary>
        Public Shared ReadOnly RowDoubleClickCommandProperty As DependencyProperty = DependencyProperty.Register("RowDoubleClickCommand", _
            GetType(ICommand), GetType(LTTableView), _
            New PropertyMetadata(Nothing))

        ''' <summary>
        ''' Passed unchanged to RowDoubleClickCommand.Execute on each left-button double-click.
        ''' </summary>
        Public Shared ReadOnly RowDoubleClickCommandParameterProperty As DependencyProperty = DependencyProperty.Register("RowDoubleClickCommandParameter", _
            GetType(Object), GetType(LTTableView), _
            New PropertyMetadata(Nothing))

        ''' <summary>
        ''' Registered without metadata, so it defaults to Nothing, and filter combo boxes then keep
        ''' their own item template.
        ''' </summary>
        Public Shared ReadOnly FilterComboBoxTemplateProperty As DependencyProperty = DependencyProperty.Register("FilterComboBoxTemplate", _
            GetType(DataTemplate), GetType(LTTableView))

        ''' <summary>
        ''' Registered without metadata, so an unset RowMargin reads as a Thickness of zero on every
        ''' side.
        ''' </summary>
        Public Shared ReadOnly RowMarginProperty As DependencyProperty = DependencyProperty.Register("RowMargin", _
            GetType(Thickness), GetType(LTTableView))

        ''' <summary>
        ''' Defaults to False, so CreateFilterColumn returns the base filter columns unless this is
        ''' set.
        ''' </summary>
        Public Shared ReadOnly LimitedFiltersProperty As DependencyProperty = DependencyProperty.Register("LimitedFilters", _
            GetType(Boolean), GetType(LTTableView))
#End Region

        ''' <summary>
        ''' CurrentCopyText starts empty so the copy command has a string to place before any cell
        ''' has been clicked. The view runs its own row double-click and, on the right-button press
        ''' that comes before the row menu opens, stores the clicked cell's text.
        ''' </summary>
        Public Sub New()
            ' Initialize our current copy text to String.Empty
            Me.CurrentCopyText = String.Empty
            AddHandler Me.RowDoubleClick, AddressOf RowDoubleClickAction
            ' Passing True for handledEventsToo makes the handler run even after the grid has
            ' marked the press as handled, so the cell text is still captured.
            Me.AddHandler(MouseRightButtonDownEvent, New MouseButtonEventHandler(AddressOf StoreFocusedRowCellDisplayTextAction), True)

            ' Each entry names a column header menu item that is removed, along with its link,
            ' whenever that menu is built.
            Dim GridMenuRemovals As RemoveBarItemAndLinkAction() = {
                New RemoveBarItemAndLinkAction() With {.ItemName = "ItemColumnChooser"},
                New RemoveBarItemAndLinkAction() With {.ItemName = "ItemGroupColumn"},
                New RemoveBarItemAndLinkAction() With {.ItemName = "ItemSortAscending"},
                New RemoveBarItemAndLinkAction() With {.ItemName = "ItemSortDescending"},
                New RemoveBarItemAndLinkAction() With {.ItemName = "ItemGroupBox"},
                New RemoveBarItemAndLinkAction() With {.ItemName = "ItemClearSorting"},
                New RemoveBarItemAndLinkAction() With {.ItemName = "BestFit"},
                New RemoveBarItemAndLinkAction() With {.ItemName = "BestFitColumns"}
            }

            For Each BarItemToRemove As RemoveBarItemAndLinkAction In GridMenuRemovals
                Me.ColumnMenuCustomizations.Add(BarItemToRemove)
            Next BarItemToRemove
        End Sub

#Region "Properties"
        Public Property RefreshCommand As ICommand
            Get
                ' TryCast turns any value that isn't an ICommand into Nothing instead of throwing.
                Return TryCast(GetValue(RefreshCommandProperty), ICommand)
            End Get
            Set(value As ICommand)
                SetValue(RefreshCommandProperty, value)
            End Set
        End Property

        Public Property ShowRefreshButton As Boolean
            Get
                Return CBool(GetValue(ShowRefreshButtonProperty))
            End Get
            Set(value As Boolean)
                SetValue(ShowRefreshButtonProperty, value)
            End Set
        End Property

        Public Property RowDoubleClickCommand As ICommand
            Get
                Return CType(GetValue(RowDoubleClickCommandProperty), ICommand)
            End Get

            Set(value As ICommand)
                SetValue(RowDoubleClickCommandProperty, value)
            End Set
        End Property

        Public Property RowDoubleClickCommandParameter As Object
            Get
                Return GetValue(RowDoubleClickCommandParameterProperty)
            End Get

            Set(ByVal value As Object)
                SetValue(RowDoubleClickCommandParameterProperty, value)
            End Set
        End Property
        Public Property FilterComboBoxTemplate As DataTemplate
            Get
                Return CType(GetValue(FilterComboBoxTemplateProperty), DataTemplate)
            End Get

            Set(value As DataTemplate)
                SetValue(FilterComboBoxTemplateProperty, value)
            End Set
        End Property

        Public Property RowMargin As Thickness
            Get
                Return CType(GetValue(RowMarginProperty), Thickness)
            End Get

            Set(value As Thickness)
                SetValue(RowMarginProperty, value)
            End Set
        End Property
        Public Property LimitedFilters As Boolean
            Get
                Return CBool(GetValue(LimitedFiltersProperty))
            End Get

            Set(value As Boolean)
                SetValue(LimitedFiltersProperty, value)
            End Set
        End Property

#Region "Internal Read Only Copy Cell Text Methods"
        ''' <summary>
        ''' Each of the three command properties returns a single instance created with the view, so
        ''' bindings always see the same object.
        ''' </summary>
        Public ReadOnly Property CopyCellTextCommand() As ICommand
            Get
                Return _copyCellTextCommand
            End Get
        End Property

        Public ReadOnly Property PrintListCommand() As ICommand
            Get
                Return _printListCommand
            End Get
        End Property

        Public ReadOnly Property ExportToExcelCommand() As ICommand
            Get
                Return _exportToExcelCommand
            End Get
        End Property

        ''' <summary>
        ''' Shared state between the mouse handler, which writes it, and CopyCellTextAction, which
        ''' reads it.
        ''' </summary>
        Private Property CurrentCopyText As String

        ''' <summary>
        ''' The command parameter is ignored; the text always comes from CurrentCopyText.
        ''' </summary>
        Private ReadOnly _copyCellTextCommand As ICommand = New RelayCommand(New Action(Of Object)(AddressOf CopyCellTextAction), Nothing, Nothing, False, Nothing)
        Private Sub CopyCellTextAction(ByVal sender As Object)
            Try
                ' Any exception from the clipboard is dropped, so a failed copy never leaves the
                ' command.
                Clipboard.SetText(Me.CurrentCopyText)
            Catch ex As Exception
                'Swallow the copy text call here.
            End Try
        End Sub

        Private ReadOnly _printListCommand As ICommand = New RelayCommand(New Action(Of Object)(AddressOf PrintListAction), Nothing, Nothing, False, Nothing)
        Private Sub PrintListAction(ByVal sender As Object)
            ' The parameter must be the view to print: null raises ArgumentNullException, and any
            ' other type fails at the DirectCast with an InvalidCastException.
            If sender Is Nothing Then
                Throw New ArgumentNullException("sender", "PrintListAction received a null argument. There was probably no command parameter.")
            End If
            Dim senderView As LTTableView = DirectCast(sender, LTTableView)
            senderView.ShowPrintPreviewDialog(Nothing)
        End Sub

        Private ReadOnly _exportToExcelCommand As ICommand = New RelayCommand(New Action(Of Object)(AddressOf ExportToExcelAction), Nothing, Nothing, False, Nothing)
        Private Sub ExportToExcelAction(ByVal sender As Object)
            If sender Is Nothing Then
                Throw New ArgumentNullException("sender", "ExportToExcelAction received a null argument. There was probably no command parameter.")
            End If
            Dim senderView As LTTableView = DirectCast(sender, LTTableView)
            ' The filter allows only .xlsx, and the default extension is added when the user types
            ' a name without one.
            Dim SaveFileDialog As Microsoft.Win32.SaveFileDialog = New Microsoft.Win32.SaveFileDialog With {
              .DefaultExt = ".xlsx",
              .Filter = "Excel document (.xlsx)|*.xlsx"
            }
            ' ShowDialog returns a nullable Boolean that is False on cancel, so nothing is written
            ' unless the user confirms a file name.
            If SaveFileDialog.ShowDialog().Value Then
                senderView.ExportToXlsx(SaveFileDialog.FileName)
            End If
        End Sub

        Public Sub StoreFocusedRowCellDisplayTextAction(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
            Dim CellSelectionView = DirectCast(sender, LTTableView)
            Dim CellSelectionGrid As DevExpress.Xpf.Grid.GridControl = CellSelectionView.Grid
            ' Hit-tests the element that actually received the press, which may lie deep inside a
            ' cell's template.
            Dim DxHitInfo As TableViewHitInfo = CellSelectionView.CalcHitInfo(DirectCast(e.OriginalSource, DependencyObject))
            ' Presses outside a data cell, such as on headers or empty space, leave the previously
            ' stored text in place.
            If DxHitInfo.InRowCell Then
                Try
                    ' The text comes from the row focused at that moment and the column that was
                    ' hit.
                    Me.CurrentCopyText = CellSelectionGrid.GetFocusedRowCellDisplayText(DxHitInfo.Column)
                Catch
                    ' A failed lookup clears the text, so an earlier cell's value can't be copied
                    ' by mistake.
                    Me.CurrentCopyText = ""
                End Try
            End If
        End Sub

        Public Sub RowDoubleClickAction(sender As Object, e As RowDoubleClickEventArgs)
            ' Only left-button double-clicks run the command, and nothing happens when no command
            ' is bound.
            If e.ChangedButton = MouseButton.Left Then
                If Me.RowDoubleClickCommand IsNot Nothing Then
                    Me.RowDoubleClickCommand.Execute(Me.RowDoubleClickCommandParameter)
                End If
            End If
        End Sub

#End Region
#End Region
        Private Sub LTTableView_FilterEditorCreated(sender As Object, e As FilterEditorEventArgs) Handles MyBase.FilterEditorCreated
            ' BeginInvoke defers the call until the filter control sits inside its window;
            ' EnableModelessKeyboardInterop then lets that WPF window receive keyboard input while
            ' a Windows Forms message loop is running.
            Dispatcher.BeginInvoke(New Action(Sub() System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(DevExpress.Xpf.Core.Native.LayoutHelper.FindLayoutOrVisualParentObject(Of Window)(e.FilterControl))))
            AddHandler e.FilterControl.BeforeShowValueEditor, AddressOf LTTableView_BeforeShowValueEditor
            ' Both handlers are removed again in LTTableView_FilterControlUnloaded, so each editor
            ' instance is hooked only while it is loaded.
            AddHandler e.FilterControl.Unloaded, AddressOf LTTableView_FilterControlUnloaded
        End Sub

        Private Sub LTTableView_BeforeShowValueEditor(ByVal sender As Object, ByVal e As DevExpress.Xpf.Editors.Filtering.ShowValueEditorEventArgs)
            Dim combo As DevExpress.Xpf.Editors.ComboBoxEdit = TryCast(e.Editor, DevExpress.Xpf.Editors.ComboBoxEdit)
            If combo IsNot Nothing Then
                ' An unset FilterComboBoxTemplate leaves the editor's own template untouched, and
                ' editors that aren't combo boxes are skipped.
                If FilterComboBoxTemplate IsNot Nothing Then
                    combo.ItemTemplate = FilterComboBoxTemplate
                End If
            End If
        End Sub


        Private Sub LTTableView_FilterControlUnloaded(ByVal sender As Object, ByVal e As RoutedEventArgs)
            ' Detaching both handlers stops the unloaded filter control's events from holding
            ' references to this view.
            RemoveHandler CType(sender, DevExpress.Xpf.Editors.Filtering.FilterControl).Unloaded, AddressOf LTTableView_FilterControlUnloaded
            RemoveHandler CType(sender, DevExpress.Xpf.Editors.Filtering.FilterControl).BeforeShowValueEditor, AddressOf LTTableView_BeforeShowValueEditor
        End Sub

        Protected Overrides Function CreateFilterColumn(column As ColumnBase, useDomainDataSourceRestrictions As Boolean, useWcfSource As Boolean) As DevExpress.Xpf.Grid.GridFilterColumn
            ' The filter column type is chosen for each column as the filter UI asks for it, so
            ' changing LimitedFilters affects only columns created afterward.
            If Me.LimitedFilters = False Then
                Return MyBase.CreateFilterColumn(column, useDomainDataSourceRestrictions, useWcfSource)
            Else
                Return New LTLimitedGridFilterColumn(column, useDomainDataSourceRestrictions, useWcfSource)
            End If
        End Function

        Public Overrides Sub OnApplyTemplate()
            MyBase.OnApplyTemplate()

            ' Walks up the ListViewItem ancestors and stops at the first one named
            ' MaximizedTileListItem, or at Nothing when there is none.
            Dim ParentLTCtrl As ListViewItem = HelperFunctions.TryFindParent(Of ListViewItem)(Me, False)
            While ParentLTCtrl IsNot Nothing AndAlso ParentLTCtrl.Name <> "MaximizedTileListItem"
                ParentLTCtrl = HelperFunctions.TryFindParent(Of ListViewItem)(ParentLTCtrl, False)
            End While

            If ParentLTCtrl IsNot Nothing Then
                ' The Tag must be unset or already a List of DependencyObject; it is created on
                ' first use and then shared by every view that registers.
                If ParentLTCtrl.Tag Is Nothing Then ParentLTCtrl.Tag = New List(Of DependencyObject)
                ' Each template application appends both the view and its GridControl, so applying
                ' the template again adds them again.
                CType(ParentLTCtrl.Tag, List(Of DependencyObject)).AddRange({Me, Me.Grid})
            End If
        End Sub
    End Class
End Namespace
