' A category explorer control that shows two lists of root categories, top and bottom, and opens a
' tree of the selected category's children when that category has children or a registered empty
' template. Selection and popup state live in two read-only dependency properties whose change
' callbacks keep the lists, the selection and the shared _openedExplorer in step. A class handler
' on every UIElement closes the open explorer when the mouse is pressed outside its bounds, unless
' one of its context menus is showing. In the tree, a click on a branch toggles it and collapses
' unrelated branches, a click on a leaf runs its command and closes the popup, and items can be
' dragged to reorder the selected category's children. Loaded must run before clicks count
' templates as children, because it fills the template lookup and pushes "new item" flags up to
' parents.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Markup
Imports IxbeDor.Classes
Imports IxbeDor.AttachedProperties
Imports IxbeDor.Controls.CategoryExplorer.Classes
Imports IxbeDor.Controls.CategoryExplorer.Interfaces
Imports IxbeDor.Interfaces

Namespace Controls.CategoryExplorer
    Partial Public Class CategoryExplorer
        ''' <summary>
        ''' The one explorer whose popup is currently open, shared by all instances. It is set when
        ''' IsPopupOpen turns True and cleared by the outside-click handler, so opening a second
        ''' explorer replaces the first here without closing it.
        ''' </summary>
        Private Shared _openedExplorer As CategoryExplorer

#Region "Dependency properties"

        ''' <summary>
        ''' The constructor gives each instance its own empty list, because a list given as the
        ''' default in metadata would be shared by every instance.
        ''' </summary>
        Public Shared ReadOnly TopCategoriesProperty As DependencyProperty = DependencyProperty.Register("TopCategories", GetType(IList), GetType(CategoryExplorer))

        Public Property TopCategories As IList
            Get
                Return GetValue(TopCategoriesProperty)
            End Get
            Set(value As IList)
                SetValue(TopCategoriesProperty, value)
            End Set
        End Property

        Public Shared ReadOnly BottomCategoriesProperty As DependencyProperty = DependencyProperty.Register("BottomCategories", GetType(IList), GetType(CategoryExplorer))

        Public Property BottomCategories As IList
            Get
                Return GetValue(BottomCategoriesProperty)
            End Get
            Set(value As IList)
                SetValue(BottomCategoriesProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' A read-only property, so only the control itself can open or close the popup. Its
        ''' callback reacts to both transitions.
        ''' </summary>
        Private Shared ReadOnly IsPopupOpenPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("IsPopupOpen", GetType(Boolean), GetType(CategoryExplorer), New PropertyMetadata(New PropertyChangedCallback(AddressOf OnIsPopupOpenChanged)))
        Public Shared ReadOnly IsPopupOpenProperty As DependencyProperty = IsPopupOpenPropertyKey.DependencyProperty

        Public Property IsPopupOpen As Boolean
            Get
                Return DirectCast(GetValue(IsPopupOpenProperty), Boolean)
            End Get
            Private Set(value As Boolean)
                SetValue(IsPopupOpenPropertyKey, value)
            End Set
        End Property

        Private Shared ReadOnly SelectedCategoryPropertyKey As DependencyPropertyKey = DependencyProperty.RegisterReadOnly("SelectedCategory", GetType(Object), GetType(CategoryExplorer), New PropertyMetadata(New PropertyChangedCallback(AddressOf OnSelectedCategoryChanged)))
        Public Shared ReadOnly SelectedCategoryProperty As DependencyProperty = SelectedCategoryPropertyKey.DependencyProperty

        Public Property SelectedCategory As ICategory
            Get
                Return GetValue(SelectedCategoryProperty)
            End Get
            Private Set(value As ICategory)
                SetValue(SelectedCategoryPropertyKey, value)
            End Set
        End Property

        ''' <summary>
        ''' Closing clears SelectedCategory, and that change in turn clears the selection of both
        ''' lists through OnSelectedCategoryChanged. Opening records this instance as the one the
        ''' outside-click handler watches.
        ''' </summary>
        Private Shared Sub OnIsPopupOpenChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
            If Not DirectCast(e.NewValue, Boolean) Then
                CType(dp, CategoryExplorer).SelectedCategory = Nothing
            Else
                _openedExplorer = CType(dp, CategoryExplorer)
            End If
        End Sub

        ''' <summary>
        ''' Only a cleared selection is handled here. A new selection already comes from a list item
        ''' click, so there is nothing to sync.
        ''' </summary>
        Private Shared Sub OnSelectedCategoryChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
            If e.NewValue Is Nothing Then
                Dim currentExplorer = CType(dp, CategoryExplorer)
                currentExplorer.TopCategoriesList.SelectedItem = Nothing
                currentExplorer.BottomCategoriesList.SelectedItem = Nothing
            End If
        End Sub

#End Region

#Region "Templates"

        ''' <summary>
        ''' Created lazily on first read. Its entries are copied into _templateLookup on Loaded.
        ''' </summary>
        Private _emptyTemplates As IList

        Public ReadOnly Property EmptyTemplates As IList
            Get
                If _emptyTemplates Is Nothing Then _emptyTemplates = New List(Of EmptyTemplate)
                Return _emptyTemplates
            End Get
        End Property

        ''' <summary>
        ''' Keyed by category Guid. A key here makes a category count as having children in
        ''' Category_MouseLeftButtonDown, even when its Children list is empty.
        ''' </summary>
        Private _templateLookup As New Dictionary(Of Guid, DataTemplate)

        Friend ReadOnly Property EmptyTemplateLookup As IDictionary(Of Guid, DataTemplate)
            Get
                Return _templateLookup
            End Get
        End Property

#End Region

#Region "Events"

        ''' <summary>
        ''' Runs once for the type and hooks PreviewMouseDown for every UIElement in the
        ''' application. This lets a press anywhere be checked against whichever explorer is open.
        ''' </summary>
        Shared Sub New()
            EventManager.RegisterClassHandler(GetType(UIElement), UIElement.PreviewMouseDownEvent, New RoutedEventHandler(AddressOf UIElement_PreviewMouseDown))
        End Sub

        Public Sub New()
            InitializeComponent()
            SetValue(TopCategoriesProperty, New List(Of ICategory))
            SetValue(BottomCategoriesProperty, New List(Of ICategory))
        End Sub

        ''' <summary>
        ''' The mouse position is taken relative to the open explorer, and the popup closes only
        ''' when the point falls outside 0..ActualWidth by 0..ActualHeight. For example, with a
        ''' width of 300, a press at X = 310 closes it, while X = 300 keeps it open. While a context
        ''' menu is open, nothing closes, so clicks on the menu itself don't dismiss the popup.
        ''' </summary>
        Private Shared Sub UIElement_PreviewMouseDown(sender As Object, e As RoutedEventArgs)
            If _openedExplorer IsNot Nothing AndAlso _openedExplorer._currentMenu Is Nothing Then
                Dim position As Point = Mouse.GetPosition(_openedExplorer)
                If position.X > _openedExplorer.ActualWidth OrElse position.Y > _openedExplorer.ActualHeight OrElse position.X < 0.0 OrElse position.Y < 0.0 Then
                    _openedExplorer.IsPopupOpen = False
                    _openedExplorer = Nothing
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only categories with children or a template stay selected in the list. If the popup is
        ''' closed, it opens only for such a category. If it is open, it stays open and switches to
        ''' a category that has children, or closes for one that has none. SelectedCategory is set
        ''' before the popup state changes, so closing clears it again. When the popup was already
        ''' closed and a leaf is clicked, no change fires and SelectedCategory keeps the leaf. The
        ''' category's command runs in every case.
        ''' </summary>
        Private Sub Category_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
            Dim listBoxItem As ListBoxItem = HelperFunctions.TryFindParent(Of ListBoxItem)(sender, False)
            Dim cat As ICategory = listBoxItem.DataContext
            Dim hasChildren As Boolean = cat.Children.Count > 0 OrElse _templateLookup.ContainsKey(cat.Guid)
            listBoxItem.IsSelected = hasChildren
            SelectedCategory = cat
            If Not IsPopupOpen Then
                IsPopupOpen = hasChildren
            ElseIf Not hasChildren Then
                IsPopupOpen = False
            End If
            If cat.Command IsNot Nothing Then cat.Command.Execute(cat.CommandParameter)
        End Sub

        ''' <summary>
        ''' Loaded may fire more than once, for example after the control is re-attached. ToggleNew
        ''' only ever sets flags, and the ContainsKey check avoids a duplicate-key exception on
        ''' later runs.
        ''' </summary>
        Private Sub CategoryExplorer_Loaded(sender As Object, e As RoutedEventArgs)
            Dim cat As ICategory
            For Each cat In TopCategoriesList.ItemsSource
                ToggleNew(cat)
            Next
            For Each cat In BottomCategoriesList.ItemsSource
                ToggleNew(cat)
            Next
            For Each template As EmptyTemplate In EmptyTemplates
                If Not _templateLookup.ContainsKey(template.Guid) Then _templateLookup.Add(template.Guid, template)
            Next
        End Sub

        ''' <summary>
        ''' Handling the tunnelling right press stops it from reaching the category item and the
        ''' handlers above it.
        ''' </summary>
        Private Sub Category_PreviewMouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Applies only to a leaf flagged as new. SelectedCategory must be non-null on entry,
        ''' because its Guid is read before the wait. After 700 ms the work is dropped if the popup
        ''' closed or another category was selected in the meantime. Otherwise every item in the
        ''' hovered item's lineage, and then the selected category, loses its flag once none of its
        ''' children still carries one. The lineage projection is lazy, so it is read only after the
        ''' delay.
        ''' </summary>
        Private Async Sub TreeViewItemContainer_MouseEnter(sender As Object, e As MouseEventArgs)
            Dim newItem = CType(CType(sender, FrameworkElement).DataContext, ICategoryItem)

            If newItem.HasNewItem AndAlso newItem.Children.Count = 0 Then
                Dim current As TreeViewItem = HelperFunctions.TryFindParent(Of TreeViewItem)(sender, False)
                Dim lineage = HelperFunctions.GetLineage(Of TreeViewItem)(current)
                Dim categoriesToCheck = lineage.Select(Function(i) CType(i.DataContext, ICategoryItem))
                Dim catId = SelectedCategory.Guid

                Await Task.Delay(700)

                If SelectedCategory Is Nothing OrElse SelectedCategory.Guid <> catId Then Return

                For Each catToCheck In categoriesToCheck
                    If Not catToCheck.Children.Any(Function(c) c.HasNewItem) Then
                        catToCheck.HasNewItem = False
                    End If
                Next

                If Not SelectedCategory.Children.Any(Function(c) c.HasNewItem) Then
                    SelectedCategory.HasNewItem = False
                End If
            End If
        End Sub

#Region "TreeView"

        ''' <summary>
        ''' e is optional so the keyboard and toggle handlers can reuse this with only the node. A
        ''' branch is selected, focused and toggled, then every tree item outside its lineage is
        ''' collapsed. A leaf runs its command and closes the popup.
        ''' </summary>
        Private Sub TreeViewItem_MouseLeftButtonUp(sender As Object, Optional e As MouseEventArgs = Nothing)
            If TypeOf sender Is TreeViewItem Then
                Dim node = CType(sender, TreeViewItem)
                If node.Items.Count > 0 Then
                    node.IsSelected = True
                    node.Focus()
                    node.IsExpanded = Not node.IsExpanded

                    Dim treeView As TreeView = HelperFunctions.TryFindParent(Of TreeView)(node, False)
                    Dim lineage As IList(Of TreeViewItem) = HelperFunctions.GetLineage(Of TreeViewItem)(node)
                    For Each i In HelperFunctions.GetVisualChildren(Of TreeViewItem)(treeView)
                        CollapseUnrelatedTreeItems(i, lineage)
                    Next
                Else
                    Dim item = CType(node.DataContext, ICategoryItem)
                    If item.Command IsNot Nothing Then
                        item.Command.Execute(item.CommandParameter)
                    End If
                    IsPopupOpen = False
                End If
                If e IsNot Nothing Then e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Marked handled so double clicks stop at the item. Expansion is driven only by the
        ''' button-up handler.
        ''' </summary>
        Private Sub TreeViewItem_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
            e.Handled = True
        End Sub

#Region "Reordering"

        ''' <summary>
        ''' DoDragDrop blocks until the drop ends, and mouse moves can still arrive meanwhile. This
        ''' flag keeps a second drag from starting inside the first.
        ''' </summary>
        Private _isDragging As Boolean = False

        ''' <summary>
        ''' The dragged object is the tree's selected item, not necessarily the one under the mouse.
        ''' A drag starts only when the selected category allows reordering and the left button is
        ''' down. The ancestor search includes the sender itself.
        ''' </summary>
        Private Sub TreeViewItem_MouseMove(sender As Object, e As MouseEventArgs)
            Dim treeView As TreeView = HelperFunctions.TryFindParent(Of TreeView)(CType(sender, TreeViewItem), True)

            If SelectedCategory.AllowItemReordering AndAlso treeView.SelectedItem IsNot Nothing AndAlso Not _isDragging AndAlso e.LeftButton = MouseButtonState.Pressed Then
                _isDragging = True
                DragDrop.DoDragDrop(treeView, treeView.SelectedItem, DragDropEffects.Move)
                _isDragging = False
            End If
        End Sub

        ''' <summary>
        ''' Only the first data format is read. Indices are looked up in SelectedCategory.Children,
        ''' and the indicator shows the side the item will land on. For example, dragging index 4
        ''' over index 1 lights the top indicator, and dragging index 1 over index 4 lights the
        ''' bottom one. Hovering an item over itself shows nothing.
        ''' </summary>
        Private Sub TreeViewItem_DragOver(sender As Object, e As DragEventArgs)
            Dim formats As String() = e.Data.GetFormats()
            Dim draggedItem As Object = Nothing
            If formats.Count > 0 Then
                draggedItem = e.Data.GetData(formats(0), True)
                If TypeOf draggedItem Is ICategoryItem Then
                    Dim dropTarget As TreeViewItem = CType(sender, TreeViewItem)
                    Dim draggedCategoryItem As ICategoryItem = CType(draggedItem, ICategoryItem)
                    If dropTarget.DataContext IsNot draggedCategoryItem Then
                        Dim draggedIndex = SelectedCategory.Children.IndexOf(draggedCategoryItem)
                        Dim dropTargetIndex = SelectedCategory.Children.IndexOf(CType(dropTarget.DataContext, ICategoryItem))
                        If draggedIndex > dropTargetIndex Then
                            TreeViewItemHelper.SetIsTopDragIndicatorVisible(dropTarget, True)
                        Else
                            TreeViewItemHelper.SetIsBottomDragIndicatorVisible(dropTarget, True)
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Both indicators are cleared, because DragOver may have lit either one.
        ''' </summary>
        Private Sub TreeViewItem_DragLeave(sender As Object, e As DragEventArgs)
            Dim dropTarget As TreeViewItem = CType(sender, TreeViewItem)
            TreeViewItemHelper.SetIsTopDragIndicatorVisible(dropTarget, False)
            TreeViewItemHelper.SetIsBottomDragIndicatorVisible(dropTarget, False)
        End Sub

        ''' <summary>
        ''' Indicators are cleared before the move so the target doesn't keep one lit. For example,
        ''' with children A, B, C, D, dropping D onto B calls Move(3, 1, False), the same case in
        ''' which DragOver showed the top indicator on B.
        ''' </summary>
        Private Sub TreeViewItem_Drop(sender As Object, e As DragEventArgs)
            Dim formats As String() = e.Data.GetFormats()
            Dim draggedItem As Object = Nothing
            If formats.Count > 0 Then
                draggedItem = e.Data.GetData(formats(0), True)
                If TypeOf draggedItem Is ICategoryItem Then
                    Dim draggedItemModel As ICategoryItem = CType(draggedItem, ICategoryItem)
                    Dim dropTarget As TreeViewItem = CType(sender, TreeViewItem)
                    TreeViewItemHelper.SetIsTopDragIndicatorVisible(dropTarget, False)
                    TreeViewItemHelper.SetIsBottomDragIndicatorVisible(dropTarget, False)
                    If draggedItemModel IsNot dropTarget.DataContext Then
                        Dim draggedIndex = SelectedCategory.Children.IndexOf(draggedItemModel)
                        Dim dropTargetIndex = SelectedCategory.Children.IndexOf(CType(dropTarget.DataContext, ICategoryItem))
                        SelectedCategory.Children.Move(draggedIndex, dropTargetIndex, False)
                    End If
                End If
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Enter or Right arrow acts like a click on the tree item. From the expander toggle, focus
        ''' is cleared first and the toggle's templated parent item is used. The click handler gets
        ''' no event args, so the key is marked handled here instead.
        ''' </summary>
        Private Sub RowItem_PreviewKeyDown(sender As Object, e As KeyEventArgs)
            If e.Key = Key.Enter OrElse e.Key = Key.Right Then
                If TypeOf sender Is ToggleButton Then
                    Dim toggle = CType(sender, ToggleButton)
                    Keyboard.ClearFocus()
                    Dim node = TryCast(toggle.TemplatedParent, TreeViewItem)
                    If node IsNot Nothing Then
                        TreeViewItem_MouseLeftButtonUp(node)
                        e.Handled = True
                    End If
                ElseIf TypeOf sender Is TreeViewItem Then
                    TreeViewItem_MouseLeftButtonUp(sender)
                    e.Handled = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Handling the tunnelling release keeps the bubbling button-up from also reaching
        ''' TreeViewItem_MouseLeftButtonUp, which would toggle the node a second time.
        ''' </summary>
        Private Sub ExpandToggle_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
            If TypeOf sender Is ToggleButton Then
                Keyboard.ClearFocus()
                Dim node = TryCast(CType(sender, ToggleButton).TemplatedParent, TreeViewItem)
                If node IsNot Nothing Then
                    TreeViewItem_MouseLeftButtonUp(node)
                    e.Handled = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Recursive over visual children. Items in the clicked node's lineage keep their expansion
        ''' state, and every other item is collapsed.
        ''' </summary>
        Private Sub CollapseUnrelatedTreeItems(item As TreeViewItem, lineage As IList(Of TreeViewItem))
            If Not lineage.Contains(item) Then
                item.IsExpanded = False
            End If
            For Each i In HelperFunctions.GetVisualChildren(Of TreeViewItem)(item)
                CollapseUnrelatedTreeItems(i, lineage)
            Next
        End Sub
#End Region

        ''' <summary>
        ''' Depth-first: a child's subtree is settled before the child's flag is read, so a flag
        ''' rises through every level. For example, if C is new in A &gt; B &gt; C, then B is
        ''' flagged, and then A. Flags are only ever set here, never cleared.
        ''' </summary>
        Private Sub ToggleNew(item As ICategoryExplorerObject)
            For Each c As ICategoryExplorerObject In item.Children
                ToggleNew(c)
                If c.HasNewItem Then
                    item.HasNewItem = True
                End If
            Next
        End Sub

        ''' <summary>
        ''' Non-null exactly while a context menu opened by the header handler is showing. The
        ''' outside-click handler checks it.
        ''' </summary>
        Private _currentMenu As ContextMenu

        ''' <summary>
        ''' A new menu is built on each right click from the item's MenuItems, with the header text
        ''' as the placement target.
        ''' </summary>
        Private Sub Header_MouseRightButtonUp(sender As Object, e As MouseButtonEventArgs)
            Dim textBlock = CType(sender, TextBlock)
            Dim item = CType(textBlock.DataContext, ICategoryItem)
            _currentMenu = New ContextMenu() With {.PlacementTarget = textBlock, .ItemsSource = item.MenuItems}
            AddHandler _currentMenu.Closed, New RoutedEventHandler(AddressOf ContextMenu_Closed)
            _currentMenu.IsOpen = True
            e.Handled = True
        End Sub

        ''' <summary>
        ''' VB delegates compare by target and method, so a fresh delegate removes the one added on
        ''' open. Clearing _currentMenu lets outside clicks close the popup again.
        ''' </summary>
        Private Sub ContextMenu_Closed(sender As Object, e As EventArgs)
            RemoveHandler CType(sender, ContextMenu).Closed, New RoutedEventHandler(AddressOf ContextMenu_Closed)
            _currentMenu = Nothing
        End Sub

        Private Sub Grid_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
            ' Any left click that reaches the root grid unhandled closes the popup, but for the
            ' release of a click on the category lists, where the press on a category already opened,
            ' switched or closed it.
            Dim list = HelperFunctions.TryFindParent(Of ListBox)(e.OriginalSource)
            If list Is TopCategoriesList OrElse list Is BottomCategoriesList Then Return
            IsPopupOpen = False
        End Sub

        ''' <summary>
        ''' Keeps at most one list selected. Clearing the other list raises its SelectionChanged
        ''' with no selected item, and both conditions ignore that, so the two lists don't keep
        ''' clearing each other.
        ''' </summary>
        Private Sub CategoriesList_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
            If sender Is TopCategoriesList AndAlso TopCategoriesList.SelectedItem IsNot Nothing Then
                BottomCategoriesList.SelectedItem = Nothing
            ElseIf sender Is BottomCategoriesList AndAlso BottomCategoriesList.SelectedItem IsNot Nothing Then
                TopCategoriesList.SelectedItem = Nothing
            End If
        End Sub

#End Region

    End Class
End Namespace
