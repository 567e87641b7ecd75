Imports EvvaLin.Interfaces
Imports IxbeDor.Classes
Imports IxbeDor.Controls.CategoryExplorer.Classes
Imports IxbeDor.Controls.SearchableTree.Classes
Imports IxbeDor.Controls.SearchableTree.Enums
Imports IxbeDor.Controls.SearchMenu.Classes
Imports IxbeDor.Controls.SearchMenu.Interfaces
Imports IxbeDor.Controls.TabControl.Classes
Imports IxbeDor.Controls.TreePresenter.Classes
Imports IxbeDor.Controls.TreePresenter.Interfaces
Imports IxbeDor.Controls.TreeSelector.Classes
Imports IxbeDor.Interfaces
Imports IxbeDor.Services.ViewFinder.Interfaces
Imports Xunit

''' <summary>Records what an update receiver is handed, and stands in for the view finder factory.</summary>
Friend Class TreesReceiver
    Implements IUpdateReceiver, IViewFinderFactory(Of Type)

    ''' <summary>
    ''' Each value passed to Update is appended here in call order, so a test can compare the whole
    ''' sequence of deliveries with one Assert.Equal.
    ''' </summary>
    Public ReadOnly Received As New List(Of Object)

    Public Sub Update(data As Object) Implements IUpdateReceiver.Update
        Received.Add(data)
    End Sub

    Public Function Create() As IViewFinder(Of Type) Implements IViewFinderFactory(Of Type).Create
        Return Nothing
    End Function
End Class

Public Class TreesSearchableTreeViewModelTests
    <Fact>
    Public Sub SearchMatchIsACaseInsensitiveSubstring()
        Dim vm As New SearchableTreeViewModel()
        Dim item As New SearchableTreeItem("File Servers", 1)
        ' The search text is upper case while the header is mixed case, so a match here shows that
        ' letter case is ignored; "printer" fails because it appears nowhere in the header.
        Assert.True(vm.SearchMatch(item, "SERV"))
        Assert.True(vm.SearchMatch(item, ""))
        Assert.False(vm.SearchMatch(item, "printer"))
    End Sub
End Class

Public Class TreesSearchableTreeItemTests
    <Fact>
    Public Sub EqualityTakesKeyAndHeaderAndManagedItemsAlsoTheirType()
        Dim a As New SearchableTreeItem("Servers", 5)
        ' The items count as equal although IsEnabled differs, so that flag is not part of
        ' equality. The next lines show that the header is compared case-sensitively and the key
        ' must match.
        Assert.True(a.Equals(New SearchableTreeItem("Servers", 5, isEnabled:=False)))
        Assert.False(a.Equals(New SearchableTreeItem("servers", 5)))
        Assert.False(a.Equals(New SearchableTreeItem("Servers", 6)))
        Assert.False(a.Equals("Servers"))
        Dim computer As New ManagedTreeItem("Servers", 5, ManagedType.Computer)
        Assert.True(computer.Equals(New ManagedTreeItem("Servers", 5, ManagedType.Computer)))
        ' Managed items also compare their ManagedType. A managed item never equals a plain item
        ' with the same header and key, as the last assertion checks.
        Assert.False(computer.Equals(New ManagedTreeItem("Servers", 5, ManagedType.Client)))
        Assert.False(computer.Equals(a))
    End Sub

    <Fact>
    Public Sub ChangesAreNoticedUnderTheirOwnNames()
        Dim item As New SearchableTreeItem("A", 1)
        Dim names As New List(Of String)
        ' The handler records each PropertyName in the order it is raised, so the assertion checks
        ' both the names and their order.
        AddHandler item.PropertyChanged, Sub(s, e) names.Add(e.PropertyName)
        item.IsVisible = False
        item.State = True
        ' The header is set to its current text "A", and a "Header" change is still expected, so
        ' UpdateHeader raises even when nothing differs.
        item.UpdateHeader("A")
        Assert.Equal({"IsVisible", "State", "Header"}, names.ToArray())
    End Sub
End Class

Public Class TreesCategoryTests
    <Fact>
    Public Sub CategoryItemCloneCopiesIdentityButNotState()
        ' A command that does nothing; only its identity matters, because Assert.Same checks that
        ' the clone shares this exact instance.
        Dim command As New RelayCommand(Sub(p) Return)
        Dim item As New CategoryItem("Reports", Guid.NewGuid(), command, "tip") With {.AdditionalData = 42, .HasNewItem = True, .IsFavorite = True}
        item.Children.Add(New CategoryItem("Child", Guid.NewGuid(), Nothing))
        Dim copy = DirectCast(item.Clone(), CategoryItem)
        Assert.Equal({"Reports", "tip"}, {copy.Header, copy.ToolTip})
        Assert.Equal(item.Guid, copy.Guid)
        Assert.Same(command, copy.Command)
        Assert.Equal(42, copy.AdditionalData)
        ' The clone keeps identity data (header, tooltip, Guid, command, AdditionalData) but
        ' starts with HasNewItem and IsFavorite cleared and no children, so copying never drags a
        ' subtree or a user's marks along.
        Assert.False(copy.HasNewItem OrElse copy.IsFavorite)
        Assert.Empty(copy.Children)
    End Sub

    <Fact>
    Public Sub CloneThroughICloneableKeepsTheKind()
        Dim iconGuid = Guid.NewGuid()
        Dim category As ICloneable = New Category("Cat", Guid.NewGuid(), Nothing, iconGuid, 7, "tip", True)
        ' Cloning through ICloneable keeps the runtime type. A Category copy keeps its icon Guid,
        ' icon value 7 and reordering flag, and a CategoryItem still clones to a CategoryItem.
        Dim copy = Assert.IsType(Of Category)(category.Clone())
        Assert.Equal(iconGuid, copy.IconProviderGuid)
        Assert.Equal(7, copy.IconValue)
        Assert.True(copy.AllowItemReordering)
        Assert.IsType(Of CategoryItem)(DirectCast(New CategoryItem("Item", Guid.NewGuid(), Nothing), ICloneable).Clone())
    End Sub
End Class

Public Class TreesSearchableFamilyTests
    <Fact>
    Public Sub CountTakesVisibleResultsAtEveryDepth()
        Dim sub1 As New SearchableFamily("Sub")
        sub1.Children.AddRange(New ISearchable() {New SearchableResult("r3", Nothing), New SearchableResult("r4", Nothing), New SearchableResult("r5", Nothing),
                                New SearchableResult("hidden", Nothing) With {.IsVisible = False}})
        Dim hiddenFamily As New SearchableFamily("Hidden") With {.IsVisible = False}
        hiddenFamily.Children.Add(New SearchableResult("r6", Nothing))
        Dim family As New SearchableFamily("Top")
        family.Children.AddRange(New ISearchable() {New SearchableResult("r1", Nothing), New SearchableStatic("r2", Nothing), sub1, hiddenFamily})
        ' The tree holds seven leaf entries across two levels. One result under sub1 is hidden,
        ' and r6 sits under a hidden family, yet the count is expected to be 5.
        Assert.Equal(5, family.Count)
    End Sub

    <Fact>
    Public Sub DisposeEmptiesTheWholeFamily()
        Dim sub1 As New SearchableFamily("Sub")
        sub1.Children.Add(New SearchableResult("r2", Nothing))
        Dim family As New SearchableFamily("Top")
        family.Children.AddRange(New ISearchable() {New SearchableResult("r1", Nothing), sub1})
        ' Dispose is called only on the top family, yet the nested family must end up empty too,
        ' so disposal walks down into child families.
        family.Dispose()
        Assert.Empty(family.Children)
        Assert.Empty(sub1.Children)
    End Sub
End Class

Public Class TreesTreePresenterViewModelTests
    <Fact>
    Public Sub TitleJoinsTheSelectedPathWithoutTheRoot()
        Dim root As New SearchableTreeItem("Root", 1)
        ' Parents are set by hand and only the root is passed to the tree view model.
        Dim a As New SearchableTreeItem("A", 2) With {.Parent = root}
        Dim b As New SearchableTreeItem("B", 3) With {.Parent = a}
        Dim tree As New SearchableTreeViewModel({root})
        Dim presenter As ITreePresenterViewModel = New TreePresenterViewModel(tree, New TreesReceiver(), New TreesReceiver())
        Assert.Equal("", presenter.GenerateTitle())
        tree.SelectedItem = b
        ' Selecting B yields the path from below the root down to B, joined with " : ". Selecting
        ' the root itself leaves nothing to join, so the title is empty, as it is with no
        ' selection.
        Assert.Equal("A : B", presenter.GenerateTitle())
        tree.SelectedItem = root
        Assert.Equal("", presenter.GenerateTitle())
    End Sub
End Class

Public Class TreesTabControlViewModelTests
    <Fact>
    Public Sub UpdateReachesTheContentOfEveryTabButNotNothing()
        Dim first As New TreesReceiver(), second As New TreesReceiver()
        ' The third tab has Nothing as content, so Update must skip it without failing.
        Dim tabs As New TabControlViewModel({New TabItem("One", first), New TabItem("Two", second), New TabItem("Empty", Nothing)}, first)
        tabs.Update(Nothing)
        tabs.Update(5)
        ' Update(Nothing) reaches no receiver, so each receiver sees only the 5.
        Assert.Equal({5}, first.Received.ToArray())
        Assert.Equal({5}, second.Received.ToArray())
    End Sub
End Class

Public Class TreesTreeSelectorViewModelTests
    <Fact>
    Public Sub DefaultButtonNeedsASelectedItemNotBeingEdited()
        Dim tree As New SearchableTreeViewModel()
        Dim selector As New TreeSelectorViewModel(tree, "Pick one", "next")
        ' The default button's header "next" comes back upper-cased and is followed by a CANCEL
        ' button.
        Assert.Equal({"NEXT", "CANCEL"}, selector.Buttons.Select(Function(b) b.Header).ToArray())
        Assert.False(selector.CanDefaultButtonExecute())
        tree.SelectedItem = New SearchableTreeItem("A", 1)
        Assert.True(selector.CanDefaultButtonExecute())
        tree.SelectedItem.InEditMode = True
        ' A selection is required, and an item that is in edit mode disables the default button
        ' again.
        Assert.False(selector.CanDefaultButtonExecute())
    End Sub

    <Fact>
    Public Sub CheckBoxModeNeedsACheckedItem()
        Dim tree As New SearchableTreeViewModel(mode:=TreeSelectionMode.CheckBox)
        Dim selector As New TreeSelectorViewModel(tree, "Pick some")
        tree.SelectedItem = New SearchableTreeItem("A", 1)
        ' In check-box mode a selected item alone is not enough; the default button enables only
        ' once CheckedItems holds an item.
        Assert.False(selector.CanDefaultButtonExecute())
        tree.CheckedItems.Add(tree.SelectedItem)
        Assert.True(selector.CanDefaultButtonExecute())
    End Sub
End Class
