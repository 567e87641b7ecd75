' A WPF tree control with a search filter, in-place creation and renaming of items, and per-item
' context menus, all driven by an ISearchableTreeViewModel taken from the DataContext. Search text
' goes through SearchText into a recursive filter that sets each item's IsVisible and IsExpanded
' flags, with the items source detached and reattached around the change. Creating or renaming
' puts one item into edit mode and records it as PendingItem. While PendingItem is set, context
' menus and expansion toggles are refused, and Tab, the commit command or a click elsewhere runs
' CommitChangesCore, which calls the view model and clears PendingItem. Selection goes through
' OnSelectedItemChanged, which keeps the view model's SelectedItem and the SelectedItemChanged
' event in step and does nothing in checkbox mode, where CheckedItems is maintained instead.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Threading
Imports DevExpress.Mvvm
Imports IxbeDor.Classes
Imports IxbeDor.Controls.SearchableTree.Interfaces
Imports IxbeDor.Controls.SearchableTree.Classes
Imports IxbeDor.Controls.SearchableTree.Enums
Imports IxbeDor.Controls.SearchBox
Imports IxbeDor.Interfaces
Imports IxbeDor.Controls.SearchableTree.Overrides

Namespace Controls.SearchableTree
Public Class SearchableTree
    ''' <summary>
    ''' Text box of the header being edited; it is set when its sibling text block is disabled and
    ''' cleared when the block is re-enabled, and the mouse handlers commit through it while an item
    ''' is pending.
    ''' </summary>
    Private _pendingTextBox As TextBox

    ' Handles the refusal to simply reselect a selected item if both "TemporarySelectedItem" and "SelectedItem" are set by using recursive compare code
    Private Property LastViewHandledSelectedItem As ISearchableTreeItem

    ' Temporarily holds the previously selected item (in order to re-select it upon "search box clearing" (which is not a true change in the search context when the "clear-all-items" method is executed for performance reasons); this setup helps optimize the change process from a human-perception POV
    Private Property TemporarySelectedItem As ISearchableTreeItem

#Region "Dependency Property Implementation(s)"
    ''' <summary>
    ''' Read-only dependency property holding the item in edit mode, either a new placeholder or an
    ''' item being renamed; only this class can set it, through the private setter.
    ''' </summary>
    Private Shared ReadOnly PendingItemPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("PendingItem", GetType(ISearchableTreeItem), GetType(SearchableTree), New PropertyMetadata(Nothing))
    Friend Shared ReadOnly PendingItemProperty As DependencyProperty = SearchableTree.PendingItemPropertyKey.DependencyProperty

    Private Shared ReadOnly IsResultSetEmptyPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("IsResultSetEmpty", GetType(Boolean), GetType(SearchableTree), New PropertyMetadata())
    Friend Shared ReadOnly IsResultSetEmptyProperty As DependencyProperty = SearchableTree.IsResultSetEmptyPropertyKey.DependencyProperty

    ''' <summary>
    ''' Item whose context menu is open; it is set after the menu opens and reset to Nothing when
    ''' the menu closes.
    ''' </summary>
    Private Shared ReadOnly RightClickedItemPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("RightClickedItem", GetType(ISearchableTreeItem), GetType(SearchableTree), New PropertyMetadata(Nothing))
    Friend Shared ReadOnly RightClickedItemProperty As DependencyProperty = SearchableTree.RightClickedItemPropertyKey.DependencyProperty

#End Region

#Region "Public Property & Event Implementation(s)"
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem Aufruf InitializeComponent() hinzu.
    End Sub

    Friend Property PendingItem As ISearchableTreeItem
        Get
            Return GetValue(SearchableTree.PendingItemProperty)
        End Get
        Private Set(value As ISearchableTreeItem)
            SetValue(SearchableTree.PendingItemPropertyKey, value)
        End Set
    End Property

    Friend Property IsResultSetEmpty As Boolean
        Get
            Return GetValue(SearchableTree.IsResultSetEmptyProperty)
        End Get
        Private Set(value As Boolean)
            SetValue(SearchableTree.IsResultSetEmptyPropertyKey, value)
        End Set
    End Property

    Friend Property RightClickedItem As ISearchableTreeItem
        Get
            Return GetValue(SearchableTree.RightClickedItemProperty)
        End Get
        Private Set(value As ISearchableTreeItem)
            SetValue(SearchableTree.RightClickedItemPropertyKey, value)
        End Set
    End Property

    Private ReadOnly Property ViewModel As ISearchableTreeViewModel
        Get
            Return DataContext
        End Get
    End Property

    Public WriteOnly Property SearchText As String
        Set(value As String)
            ' A Nothing value is ignored entirely, so the tree keeps its current filter; an empty
            ' string is the clear case.
            If value IsNot Nothing Then
                ' A selection is stored only while none is held, so a run of keystrokes keeps the
                ' selection that existed before the search began.
                If Me.Tree.SelectedItem IsNot Nothing AndAlso Me.TemporarySelectedItem Is Nothing = True Then
                    Me.TemporarySelectedItem = Me.Tree.SelectedItem
                End If

                Dim clear = (value.Length = 0)
                ' The items source is detached while every node's IsVisible and IsExpanded flags
                ' change and reattached at the end, so the tree regenerates its containers once
                ' instead of reacting to each flag.
                Tree.ItemsSource = Nothing
                If ViewModel IsNot Nothing AndAlso ViewModel.Items IsNot Nothing Then
                    For Each item In ViewModel.Items
                        ' Passing value.Length = 0 as the parent override makes every node visible
                        ' and collapsed on clear, whatever SearchMatch returns for an empty
                        ' string.
                        Me.FilterNode(item, value, value.Length = 0)
                    Next

                    If clear = True Then
                        ' Checkbox mode does not restore the stored item. Otherwise its ancestors
                        ' are expanded so it can be seen, it is selected again and reported
                        ' through OnSelectedItemChanged, and then it is forgotten.
                        If Me.TemporarySelectedItem IsNot Nothing AndAlso Me.Mode <> TreeSelectionMode.CheckBox Then
                            Me.ExpandItemUp(Me.TemporarySelectedItem)
                            Me.TemporarySelectedItem.IsSelected = True
                            Me.TemporarySelectedItem.AllowFocus = True
                            Me.OnSelectedItemChanged(Me.TemporarySelectedItem)
                            Me.TemporarySelectedItem = Nothing
                        End If
                    End If

                    ' A single root is left expanded after any filter or clear, so its children
                    ' show instead of one collapsed row.
                    If ViewModel.Items.Count = 1 Then
                        ViewModel.Items.Item(0).IsExpanded = True
                    End If
                End If
                Tree.ItemsSource = ViewModel.Items
            End If
        End Set
    End Property

    Public ReadOnly Property Mode As TreeSelectionMode
        Get
            Return ViewModel.Mode
        End Get
    End Property

    Public Event SelectedItemChanged As EventHandler(Of SelectedItemChangedEventArgs)
    Public Event TreeItemRenamed As EventHandler(Of TreeItemRenamedEventArgs)

#End Region

#Region "Private Method, Property & Constant Declaration(s)"

#Region "Command Property Implementation(s)"
    ''' <summary>
    ''' Each command is created once per control instance by its property initialiser;
    ''' ContextMenu_Closed compares menu entries against these exact instances.
    ''' </summary>
    Public ReadOnly Property CreateNewCommand As IPermissionCommand = New RelayCommand(AddressOf CreateNewAction)

    ''' <summary>
    ''' The parameter must be the item that will own the new child. The child is a placeholder whose
    ''' key Int32.MinValue marks it as not yet created: cancel removes it, and commit asks the view
    ''' model to replace it with a real item. It goes in at index 0, so it appears first under its
    ''' expanded parent.
    ''' </summary>
    Private Sub CreateNewAction(param As Object)
        Dim itemToCreate As ISearchableTreeItem = param
        itemToCreate.IsExpanded = True
        Dim newItem = New SearchableTreeItem(ViewModel.NewItemPlaceholderName, Int32.MinValue, True) With {.ParentKey = itemToCreate.Key}
        itemToCreate.Children.Insert(0, newItem)
        newItem.IsSelected = True
        newItem.AllowFocus = True
        newItem.InEditMode = True
        newItem.Parent = itemToCreate
        PendingItem = newItem
        OnSelectedItemChanged(newItem)
        ' OnSelectedItemChanged has already stored the placeholder in the view model and raised
        ' SelectedItemChanged with it. This step then clears the view model's selection, or its
        ' checked items in checkbox mode, so the placeholder is not left as the view model's
        ' SelectedItem.
        If ViewModel.Mode = TreeSelectionMode.CheckBox Then
            ViewModel.CheckedItems.Clear()
        Else
            ViewModel.SelectedItem = Nothing
        End If
    End Sub

    Public ReadOnly Property CommitTreeItemHeaderChangesCommand As ICommand = New RelayCommand(AddressOf CommitTreeItemHeaderChangesAction)

    ''' <summary>
    ''' This is an Async Sub because command execution returns nothing. The parameter is the editing
    ''' TextBox, which is converted implicitly when passed to CommitChangesCore.
    ''' </summary>
    Private Async Sub CommitTreeItemHeaderChangesAction(param As Object)
        Await CommitChangesCore(param)
    End Sub

    Public ReadOnly Property CancelTreeItemHeaderChangesCommand As ICommand = New RelayCommand(AddressOf CancelTreeItemHeaderChangesAction)

    ''' <summary>
    ''' The parameter is the editing TextBox, and its DataContext is the item; nothing happens
    ''' unless that item is in edit mode.
    ''' </summary>
    Private Sub CancelTreeItemHeaderChangesAction(param As Object)
        Dim box As TextBox = param
        Dim selItem As ISearchableTreeItem = box.DataContext
        If selItem IsNot Nothing AndAlso selItem.InEditMode = True Then
            ' A placeholder is removed from its owning collection, which is its parent's children
            ' or the root items when it has no parent, and the parent, if any, becomes the
            ' selected item.
            If selItem.Key = Int32.MinValue Then
                Dim selItemCollection As IBindableCollection(Of ISearchableTreeItem) = Nothing
                If selItem.Parent IsNot Nothing Then
                    selItemCollection = selItem.Parent.Children
                    selItem.Parent.IsSelected = True
                    OnSelectedItemChanged(selItem.Parent)
                Else
                    selItemCollection = ViewModel.Items
                End If

                selItemCollection.Remove(selItem)
            Else
                ' An existing item's header has not changed, because UpdateHeader runs only on
                ' commit; the box is reset to the current header and the item stays selected.
                selItem.InEditMode = False
                box.Text = selItem.Header
                selItem.IsSelected = True
            End If

            ' Clearing PendingItem re-enables context menus and expansion toggles.
            PendingItem = Nothing
        End If
    End Sub

    Public ReadOnly Property RenameItemCommand As IPermissionCommand = New RelayCommand(AddressOf RenameItemAction)

    ''' <summary>
    ''' The menu passes the right-clicked item as the parameter; RightClickedItem may already be
    ''' cleared by the menu's Closed handler when this runs.
    ''' </summary>
    Private Sub RenameItemAction(param As Object)
        ' Only editable items enter edit mode; setting PendingItem blocks further menus and
        ' expansion toggles until a commit or cancel clears it.
        Dim item As ISearchableTreeItem = param
        If item IsNot Nothing AndAlso item.IsEditable = True Then
            item.InEditMode = True
            Me.PendingItem = item
        End If
    End Sub

    Public ReadOnly Property ExpandAllCommand As IPermissionCommand = New RelayCommand(AddressOf ExpandAllAction)

    Private Sub ExpandAllAction(param As Object)
        ' This uses the same detach-and-reattach pattern as SearchText while SetExpansion walks
        ' every subtree depth first.
        Tree.ItemsSource = Nothing
        For Each item In ViewModel.Items
            SetExpansion(item, True)
        Next

        Tree.ItemsSource = ViewModel.Items
    End Sub

    Public ReadOnly Property CollapseAllCommand As IPermissionCommand = New RelayCommand(AddressOf CollapseAllAction)

    Private Sub CollapseAllAction(param As Object)
        Tree.ItemsSource = Nothing
        Dim itemsToCollapse As IBindableCollection(Of ISearchableTreeItem) = Nothing
        ' With exactly one root, the root stays expanded and only its descendants collapse. For
        ' example, a single root with three children leaves the root open and the three children
        ' and everything below them closed, while two roots both close fully.
        If ViewModel.Items.Count = 1 Then
            itemsToCollapse = ViewModel.Items.ElementAt(0).Children
            ViewModel.Items.ElementAt(0).IsExpanded = True
        Else
            itemsToCollapse = ViewModel.Items
        End If

        For Each item In itemsToCollapse
            SetExpansion(item, False)
        Next

        Tree.ItemsSource = ViewModel.Items
    End Sub

    Public ReadOnly Property HandleExpansionToggleCommand As ICommand = New RelayCommand(AddressOf HandleExpansionToggleAction, AddressOf CanHandleExpansionToggle)

    Private Sub HandleExpansionToggleAction(param As Object)
        ' Does nothing in checkbox mode. The button's IsChecked has already changed when this
        ' runs, so True means the node is being expanded; the view model's selected item is then
        ' marked selected again and the handler stops.
        If ViewModel.Mode <> TreeSelectionMode.CheckBox Then
            Dim expBtn As ToggleButton = param
            If expBtn.IsChecked.Value Then
                If ViewModel.SelectedItem IsNot Nothing Then
                    ViewModel.SelectedItem.IsSelected = True
                End If

                Return
            End If

            ' On collapse, the node owning the button is deselected unless it is the view model's
            ' selection.
            Dim expBtnItem As ISearchableTreeItem = expBtn.DataContext
            If ViewModel.SelectedItem IsNot expBtnItem Then
                expBtnItem.IsSelected = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Expansion toggles are refused while an item is being created or renamed.
    ''' </summary>
    Private Function CanHandleExpansionToggle(param As Object) As Boolean
        Return PendingItem Is Nothing
    End Function

#End Region

#Region "Event Override & Submission Logic"
    Protected Overrides Sub OnPropertyChanged(e As DependencyPropertyChangedEventArgs)
        MyBase.OnPropertyChanged(e)
        ' Only a DataContext implementing ISearchableTreeViewModel is acted on; any other value
        ' leaves the tree bound to its previous items.
        If e.Property Is DataContextProperty Then
            If TypeOf e.NewValue Is ISearchableTreeViewModel Then
                Dim items = CType(e.NewValue, ISearchableTreeViewModel).Items
                Tree.ItemsSource = items
                If items IsNot Nothing AndAlso items.Count > 0 Then
                    For Each item In CType(e.NewValue, ISearchableTreeViewModel).Items
                        ' SetParent fills in the Parent links below each root. ExpandItemUp, the
                        ' right-click depth count, cancel and commit all walk those links.
                        SetParent(item)
                    Next

                    ' The first root is reported directly, without going through
                    ' OnSelectedItemChanged, so the view model's SelectedItem is not set here.
                    If ViewModel.DefaultSelectFirstNode = True Then
                        RaiseEvent SelectedItemChanged(Me, New SelectedItemChangedEventArgs(items.Item(0)))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This flag is only ever set to True, so just the first non-null tree selection of this
    ''' control is routed through OnSelectedItemChanged.
    ''' </summary>
    Private firstChange As Boolean = False
    Private Sub Tree_SelectedItemChanged(sender As Object, e As System.EventArgs) Handles Tree.SelectedItemChanged
        If Me.Mode <> TreeSelectionMode.CheckBox Then
            If firstChange = False AndAlso Tree.SelectedItem IsNot Nothing Then
                Me.OnSelectedItemChanged(Tree.SelectedItem)
                firstChange = True
            End If

            ' After that, the event fires only when the view model's SelectedItem differs from the
            ' last item this view reported. Because OnSelectedItemChanged updates
            ' LastViewHandledSelectedItem, selections made through it are not reported twice.
            If LastViewHandledSelectedItem IsNot Nothing AndAlso ViewModel.SelectedItem IsNot Nothing AndAlso LastViewHandledSelectedItem.Equals(ViewModel.SelectedItem) = False Then
                LastViewHandledSelectedItem = ViewModel.SelectedItem
                RaiseEvent SelectedItemChanged(Me, New SelectedItemChangedEventArgs(ViewModel.SelectedItem))
            End If
        End If
    End Sub

#Region "Helper Method(s)"
    Private Sub TreeViewItem_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)
        ' The right click is marked handled in all cases, so it does not reach ancestor items, and
        ' no menu opens while an edit is pending.
        e.Handled = True
        If PendingItem Is Nothing Then
            Dim eventSender As FrameworkElement = sender
            Dim item As ISearchableTreeItem = eventSender.DataContext
            Dim menuItems As New List(Of IContextMenuItem)
            If ViewModel.AllowNewItems Then
                ' Depth counts the item itself as 1 and adds one for each ancestor. With
                ' MaximumCreationDepth 3, a root (1) and its child (2) get a working Create New
                ' entry, while a grandchild (3) gets an entry whose command can never execute. A
                ' maximum of 0 or less offers no entry at all.
                If ViewModel.MaximumCreationDepth > 0 Then
                    Dim depth As Integer = 1
                    Dim parent = item.Parent
                    While parent IsNot Nothing
                        depth += 1
                        parent = parent.Parent
                    End While
                    If depth < ViewModel.MaximumCreationDepth Then
                        menuItems.Add(New ContextMenuItem("Create New", CreateNewCommand, item))
                    Else
                        menuItems.Add(New ContextMenuItem("Create New", New RelayCommand(Sub(p)
                                                                                         End Sub, Function(p)
                                                                                                      Return False
                                                                                                  End Function)))
                    End If
                End If
            End If

            ' Entries the view model supplies for this item follow the create entry and come
            ' before Rename.
            For Each menuItem In ViewModel.ItemMenuGenerator(item)
                menuItems.Add(menuItem)
            Next

            If item.IsEditable = True Then
                menuItems.Add(New ContextMenuItem("Rename", RenameItemCommand, item))
            End If

            ' The separator appears only when at least one item-specific entry comes before it;
            ' Expand All and Collapse All are always added.
            If menuItems.Count > 0 Then
                menuItems.Add(New ContextMenuSeparator)
            End If
            menuItems.Add(New ContextMenuItem("Expand All", ExpandAllCommand))
            menuItems.Add(New ContextMenuItem("Collapse All", CollapseAllCommand))

            ' A new menu is built for every right click and opened at the clicked element;
            ' RightClickedItem is set only after it opens.
            Dim newMenu = New ContextMenu With {.PlacementTarget = eventSender, .ItemsSource = ContextMenuHelper.Sanitize(menuItems)}
            AddHandler newMenu.Closed, AddressOf ContextMenu_Closed
            newMenu.IsOpen = True
            RightClickedItem = item
        End If
    End Sub

    Private Sub MenuItem_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Dim item As IContextMenuItem = CType(sender, MenuItem).DataContext
        ' A click on an entry with no command and no submenu is swallowed before the menu item
        ' processes it.
        e.Handled = (item.Command Is Nothing AndAlso item.Children.Count = 0)
    End Sub

    Private Sub ContextMenu_Closed(sender As Object, e As System.EventArgs)
        Dim menu As ContextMenu = sender
        ' The handler is removed from this one-off menu. Entries bound to the Rename and Create
        ' New command instances are then disposed, walking the sanitized list the menu actually
        ' showed.
        RemoveHandler menu.Closed, AddressOf ContextMenu_Closed
        RightClickedItem = Nothing
        For Each entry In menu.ItemsSource
            Dim menuItem As IContextMenuItem = entry
            If menuItem.Command Is RenameItemCommand OrElse menuItem.Command Is CreateNewCommand Then
                menuItem.Dispose()
            End If
        Next
    End Sub

    Private Sub HeaderEdit_KeyDown(sender As Object, e As KeyEventArgs)
        Dim item As ISearchableTreeItem = CType(sender, TextBox).DataContext
        ' Tab commits the edit through the same command as the explicit commit; other keys go on
        ' to the text box.
        If item.InEditMode = True Then
            Select Case e.Key
                Case Key.Tab
                    CommitTreeItemHeaderChangesCommand.Execute(sender)
                Case Else
            End Select
        End If
    End Sub

    Private Async Sub HeaderEdit_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        Dim block As TextBlock = sender
        ' Awaiting an empty delegate queued at ApplicationIdle resumes this handler only after
        ' higher-priority dispatcher work, such as layout, has run. Only then is the sibling
        ' TextBox in the enclosing Grid looked up and focused.
        Await Application.Current.Dispatcher.BeginInvoke(DispatcherPriority.ApplicationIdle, Sub()
                                                                                             End Sub)
        Dim box As TextBox = HelperFunctions.TryFindParent(Of Grid)(block, False).Children.OfType(Of TextBox).FirstOrDefault
        ' A disabled text block means its item is being edited. The box is made focusable, loaded
        ' with the current header, focused with all its text selected and remembered for
        ' click-away commits; re-enabling the block reverses this.
        If block.IsEnabled = False Then
            Dim item As ISearchableTreeItem = box.DataContext
            box.Focusable = True
            box.Text = item.Header
            box.Focus()
            box.SelectAll()
            _pendingTextBox = box
        Else
            box.Focusable = False
            _pendingTextBox = Nothing
        End If
    End Sub

    Private Async Sub TreeViewItem_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        Dim item As ISearchableTreeItem = CType(sender, FrameworkElement).DataContext
        ' Clicks on non-selectable items and on the item being edited are swallowed, as is every
        ' click in checkbox mode, so none of them changes the tree's selection.
        If item.IsSelectable = False OrElse item.InEditMode = True OrElse ViewModel.Mode = TreeSelectionMode.CheckBox Then
            e.Handled = True
            Return
        End If

        ' Set before any Await: once the handler awaits, the routed event has already moved on.
        If e.ClickCount > 1 Then
            e.Handled = True
        End If

        ' Clicking a different item while another is being created or renamed commits that edit
        ' first; clicking the pending item itself leaves the edit open.
        If PendingItem IsNot Nothing AndAlso PendingItem IsNot item AndAlso _pendingTextBox IsNot Nothing Then
            Await CommitChangesCore(_pendingTextBox)
        End If

        ' The double-click command runs only on exactly the second click. Its permission is
        ' checked against the item's CommandParameter, but it is executed with the item itself.
        If e.ClickCount = 2 AndAlso item.DoubleClickCommand IsNot Nothing AndAlso item.DoubleClickCommand.MayExecute(item.CommandParameter) Then
            item.DoubleClickCommand.Execute(item)
        End If
    End Sub

    Private Async Sub SearchableTreeMainGrid_MouseUp(sender As Object, e As MouseButtonEventArgs)
        ' A mouse-up anywhere on the main grid commits a pending edit, as a click on another item
        ' does.
        If PendingItem IsNot Nothing AndAlso _pendingTextBox IsNot Nothing Then
            Await CommitChangesCore(_pendingTextBox)
        End If
    End Sub

    ''' <summary>
    ''' Re-entrancy guard: BringIntoView inside the handler raises RequestBringIntoView again on the
    ''' same item, and the guard lets that nested request, carrying the widened rectangle, go on to
    ''' the scroll viewer unhandled.
    ''' </summary>
    Private _suppressRequestView As Boolean

    Private Sub TreeViewItem_RequestBringIntoView(sender As Object, e As RequestBringIntoViewEventArgs)
        If _suppressRequestView = False Then
            _suppressRequestView = True
            e.Handled = True
            Dim targetItem As System.Windows.Controls.TreeViewItem = TryCast(sender, System.Windows.Controls.TreeViewItem)
            If targetItem IsNot Nothing Then
                ' The rectangle starts 1000 units left of the item and keeps its right edge. For
                ' an item 200 wide it spans x from -1000 to 200, so horizontal scrolling favours
                ' the left side of the tree instead of jumping to the item's header.
                targetItem.BringIntoView(New Rect(-1000.0, 0.0, targetItem.ActualWidth + 1000.0, targetItem.ActualHeight))
            End If
            _suppressRequestView = False
        End If
    End Sub

    Private Sub Items_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        ' Clicks that land on the items panel itself, rather than on an item container, are
        ' swallowed.
        If TypeOf e.OriginalSource Is VirtualizingPanel Then
            e.Handled = True
        End If
    End Sub

    Private Sub CheckBox_Changed(sender As Object, e As RoutedEventArgs)
        Dim cb As CheckBox = sender
        Dim item As ISearchableTreeItem = cb.DataContext
        ' An unset (Nothing) check state counts as unchecked, and the Contains tests keep
        ' CheckedItems free of duplicates when the event repeats.
        If cb.IsChecked.GetValueOrDefault Then
            If ViewModel.CheckedItems.Contains(item) = False Then
                ViewModel.CheckedItems.Add(item)
            End If
        ElseIf ViewModel.CheckedItems.Contains(item) Then
            ViewModel.CheckedItems.Remove(item)
        End If
    End Sub

    Private Sub TreeViewItem_Selected(sender As Object, e As RoutedEventArgs)
        Dim item As ISearchableTreeItem = CType(sender, System.Windows.Controls.TreeViewItem).DataContext
        ' The item's own command runs first, then the selection is recorded. Selected bubbles
        ' through ancestor TreeViewItems, and marking it handled stops this handler from running
        ' again for their items.
        If item.Command IsNot Nothing AndAlso item.Command.MayExecute(item.CommandParameter) Then
            item.Command.Execute(item)
        End If

        Me.OnSelectedItemChanged(item)
        e.Handled = True
    End Sub

#End Region
#End Region

#Region "Method Implementation(s)"
    ''' <summary>
    ''' Recursion comes before assignment, so a subtree is linked bottom-up; only children get a
    ''' Parent, never the node passed in.
    ''' </summary>
    Private Shared Sub SetParent(item As ISearchableTreeItem)
        For Each i In item.Children
            SetParent(i)
            i.Parent = item
        Next
    End Sub

    Private Sub OnSelectedItemChanged(item As ISearchableTreeItem)
        ' Checkbox mode keeps no single selection, so nothing changes. Reselecting the same item,
        ' by Equals, also does nothing; otherwise the old item's IsSelected is cleared before the
        ' new item is stored and reported.
        If ViewModel.Mode = TreeSelectionMode.CheckBox Then
            Exit Sub
        End If

        If ViewModel.SelectedItem IsNot Nothing Then
            If ViewModel.SelectedItem.Equals(item) = True Then
                Exit Sub
            Else
                ViewModel.SelectedItem.IsSelected = False
            End If
        End If

        ViewModel.SelectedItem = item
        Me.LastViewHandledSelectedItem = item
        RaiseEvent SelectedItemChanged(Me, New SelectedItemChangedEventArgs(item))
    End Sub

    ''' <summary>
    ''' This is the shared commit path for Tab, the commit command and click-away. Blank or
    ''' whitespace-only text returns early and leaves the item in edit mode with PendingItem still
    ''' set.
    ''' </summary>
    Private Async Function CommitChangesCore(box As TextBox) As Task
        Dim selItem As ISearchableTreeItem = box.DataContext
        If selItem IsNot Nothing AndAlso selItem.InEditMode = True Then
            If String.IsNullOrWhiteSpace(box.Text) Then
                Return
            End If

            If selItem.Key = Int32.MinValue Then
                Dim selItemCollection As IBindableCollection(Of ISearchableTreeItem) = Nothing
                If selItem.Parent IsNot Nothing Then
                    selItemCollection = selItem.Parent.Children
                Else
                    selItemCollection = ViewModel.Items
                End If

                ' The header is updated before CreateKeyedItem, so the view model receives the
                ' typed name on the placeholder. Edit mode ends before the Await, as for a rename,
                ' so a click or key while the view model works does not commit the placeholder again.
                selItem.UpdateHeader(box.Text)
                selItem.InEditMode = False
                Dim createdItem As ISearchableTreeItem = Await ViewModel.CreateKeyedItem(selItem)
                ' If the view model returns Nothing, the placeholder is still removed and nothing
                ' takes its place. Otherwise the created item goes in at index 0 of the same
                ' collection, inherits the placeholder's parent link and ParentKey, and takes over
                ' its selection; it is reported through OnSelectedItemChanged when selected.
                selItemCollection.Remove(selItem)
                If createdItem IsNot Nothing Then
                    selItemCollection.Insert(0, createdItem)
                    If selItem.Parent IsNot Nothing Then
                        createdItem.Parent = selItem.Parent
                        createdItem.ParentKey = selItem.ParentKey
                    End If

                    ' The placeholder is unlinked from its parent only after that parent and its
                    ' key have been copied across.
                    selItem.Parent = Nothing
                    createdItem.IsSelected = selItem.IsSelected
                    If createdItem.IsSelected = True Then
                        OnSelectedItemChanged(createdItem)
                    End If
                End If
            Else
                ' An existing item is renamed in place, then the view model is told through
                ' RenameCallback.
                selItem.UpdateHeader(box.Text)
                selItem.InEditMode = False
                Await ViewModel.RenameCallback(selItem)
            End If
        Else
            Await Task.Yield()
        End If

        ' Every path that gets here, including an item that was not in edit mode, raises
        ' TreeItemRenamed and clears PendingItem, which re-enables menus and expansion toggles.
        RaiseEvent TreeItemRenamed(Me, New TreeItemRenamedEventArgs(selItem))
        PendingItem = Nothing
    End Function

#Region "Search Algorithm(s) and Suppport Method(s)"
    ''' <summary>
    ''' Returns whether the node or any descendant matches. parentOverride is True when an ancestor
    ''' matched, or on clear, and keeps non-matching descendants visible. With text "x", a
    ''' non-matching root A and a matching child B: B ends up visible and collapsed and returns
    ''' True, so A becomes visible and expanded to show B. If instead A matches and B does not, B
    ''' stays visible through the override and A is left collapsed.
    ''' </summary>
    Private Function FilterNode(node As ISearchableTreeItem, text As String, parentOverride As Boolean) As Boolean
        Dim match = ViewModel.SearchMatch(node, text)

        Dim childNodeMatch = False
        For Each child In node.Children
            ' Every child is filtered even after one matches, because each child's flags must be
            ' set; childNodeMatch only ever changes from False to True.
            childNodeMatch = If(FilterNode(child, text, If(match = True, True, parentOverride)) = True, True, childNodeMatch)
        Next

        ' A matching node is collapsed, and a non-matching node opens only to reveal matching
        ' descendants; empty text collapses everything.
        node.IsExpanded = If(text.Length > 0, If(match = True, False, childNodeMatch), False)
        Dim isMatch = If(match = True, True, childNodeMatch)
        node.IsVisible = If(isMatch = True, True, parentOverride)
        Return isMatch
    End Function

    ''' <summary>
    ''' This is a flat search. It yields each matching node and, under a non-matching node, that
    ''' node's matching descendants, without descending below a match. For A (no match) with child B
    ''' (match) and grandchild C (match), only B is yielded.
    ''' </summary>
    Private Iterator Function Filter(nodes As IEnumerable(Of ISearchableTreeItem), text As String) As IEnumerable(Of ISearchableTreeItem)
        For Each node In nodes
            If ViewModel.SearchMatch(node, text) Then
                Yield node
            Else
                For Each child In Filter(node.Children, text)
                    Yield child
                Next
            End If
        Next
    End Function

    ''' <summary>
    ''' Children are set before their parent, and a Nothing item is ignored.
    ''' </summary>
    Private Sub SetExpansion(item As ISearchableTreeItem, state As Boolean)
        If item Is Nothing Then

            'nothing to do here
        Else
            For Each child In item.Children
                SetExpansion(child, state)
            Next

            item.IsExpanded = state
        End If
    End Sub

    ''' <summary>
    ''' Expands the item and every ancestor up to the root, so the item can be reached in the tree.
    ''' </summary>
    Private Sub ExpandItemUp(item As ISearchableTreeItem)
        Try
            If item Is Nothing Then
                Exit Sub
            Else
                item.IsExpanded = True
                If item.Parent IsNot Nothing Then
                    ExpandItemUp(item.Parent)
                Else

                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' If the upward walk throws, the item itself is still marked expanded.
            item.IsExpanded = True
        End Try
    End Sub

    ''' <summary>
    ''' Gives the item and its whole subtree the same visibility and collapses every node in it.
    ''' </summary>
    Private Sub Tunnel(item As ISearchableTreeItem, value As Boolean)
        If item Is Nothing Then
            Exit Sub
        Else
            item.IsVisible = value
            item.IsExpanded = False
            For Each child In item.Children
                Tunnel(child, value)
            Next

            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Walks upward, making each ancestor visible and expanded, and stops at the first ancestor
    ''' that is already both.
    ''' </summary>
    Private Sub Bubble(item As ISearchableTreeItem)
        If item Is Nothing Then
            Exit Sub
        Else
            If item.Parent IsNot Nothing Then
                If item.Parent.IsVisible = False OrElse item.Parent.IsExpanded = False Then
                    item.Parent.IsVisible = True
                    item.Parent.IsExpanded = True
                    Bubble(item.Parent)
                End If

                Exit Sub
            Else
                Exit Sub
            End If
        End If
    End Sub

#End Region
#End Region

#Region "Command Property Implementation(s)"
    Public ReadOnly Property SearchCommand As ICommand = New RelayCommand(AddressOf SearchAction)

    Private Sub SearchAction(param As Object)
        ' CStr leaves a Nothing parameter as Nothing, which the SearchText setter ignores.
        Me.SearchText = CStr(param)
    End Sub

    ''' <summary>
    ''' Unless the view model searches on the Enter key only, each change of the text searches.
    ''' </summary>
    Private Sub SearchBox_TextChanged(sender As Object, e As TextChangedEventArgs)
        If ViewModel IsNot Nothing AndAlso Not ViewModel.SearchOnEnterKey Then
            ' The text is read from the event's original source, the text box whose text changed.
            Me.SearchText = CType(e.OriginalSource, TextBox).Text
        End If
    End Sub

#End Region
#End Region
End Class
End Namespace
