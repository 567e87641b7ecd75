Imports System.Security.Cryptography
Imports System.Text
Imports EvvaLinCommon.ManagedEnums
Imports IxbeDor.Classes
Imports IxbeDor.Controls.ComboBoxSelector.Classes
Imports IxbeDor.Controls.ComboBoxSelector.Interfaces
Imports IxbeDor.Controls.ComboButton.Classes
Imports IxbeDor.Controls.ComboButton.Interfaces
Imports IxbeDor.Controls.MonitorTile.ViewModels
Imports IxbeDor.Interfaces
Imports Xunit

Public Class SmallControlsButtonTests
    <Fact>
    Public Sub ComboButtonCommandModeHoldsTheCommandAndMenuModeCopiesTheItems()
        ' Built from a command, the button is in command mode, holds that same command, and has no
        ' children and no icon.
        Dim command As New RelayCommand(Sub(p) Return)
        Dim commandButton As New ComboButtonViewModel(command, "Run", Guid.NewGuid())
        Assert.Equal(IComboButtonViewModel.ComboButtonMode.Command, commandButton.Mode)
        Assert.Same(command, commandButton.Command)
        Assert.Null(commandButton.Children)
        Assert.False(commandButton.HasIcon)

        ' The menu constructor copies the items, so clearing the list afterwards still leaves A
        ' and B as children.
        Dim items As New List(Of IContextMenuItem) From {New ContextMenuItem("A"), New ContextMenuItem("B")}
        Dim menuButton As New ComboButtonViewModel(items, "Menu", Guid.NewGuid(), 3)
        items.Clear()
        Assert.Equal(IComboButtonViewModel.ComboButtonMode.Menu, menuButton.Mode)
        Assert.Null(menuButton.Command)
        Assert.Equal({"A", "B"}, menuButton.Children.Select(Function(c) c.Header).ToArray())
        ' The menu button, built with the extra argument 3, reports HasIcon True; with no children
        ' this control is hidden.
        Assert.True(menuButton.HasIcon)
        Assert.Equal(IComboButtonViewModel.VisibleState.Hidden, menuButton.VisibleStateWithNoChildren)
        ' A Nothing item list is rejected with ArgumentNullException.
        Assert.Throws(Of ArgumentNullException)(Function() New ComboButtonViewModel(CType(Nothing, IEnumerable(Of IContextMenuItem))))
    End Sub

    <Fact>
    Public Sub GridComboButtonCommandIsEnabledBySelectionCount()
        ' allowMultiSelect defaults to True.
        Dim multi As New GridControlComboButtonViewModel({New ContextMenuItem("A")})
        Dim singleRow As New GridControlComboButtonViewModel({New ContextMenuItem("A")}, allowMultiSelect:=False)
        Dim one As New List(Of String) From {"r1"}
        Dim two As New List(Of String) From {"r1", "r2"}
        ' CanExecute receives the selected rows: Nothing, an empty list or a non-list value all
        ' disable the command.
        Assert.False(multi.Command.CanExecute(Nothing))
        Assert.False(multi.Command.CanExecute(New List(Of Object)))
        Assert.False(multi.Command.CanExecute(42))
        Assert.True(multi.Command.CanExecute(one))
        Assert.True(multi.Command.CanExecute(two))
        Assert.True(singleRow.Command.CanExecute(one))
        ' With multi-select off, exactly one row enables the command and two disable it.
        Assert.False(singleRow.Command.CanExecute(two))
        Assert.Equal(IComboButtonViewModel.ComboButtonMode.Menu, multi.Mode)
        ' Unlike the plain combo button, the grid one is disabled rather than hidden when it has
        ' no children.
        Assert.Equal(IComboButtonViewModel.VisibleState.Disabled, multi.VisibleStateWithNoChildren)
    End Sub
End Class

Public Class SmallControlsSelectorTests
    <Fact>
    Public Sub ComboBoxSelectorCopiesItsItemsAndReportsTheSelection()
        Dim source As New List(Of String) From {"a", "b"}
        ' Items are copied at construction, so adding "c" to the source afterwards is not seen.
        Dim selector As IComboBoxSelectorViewModel(Of String) = New ComboBoxSelectorViewModel(Of String)("Pick one", source)
        source.Add("c")
        Assert.Equal({"a", "b"}, selector.Items.ToArray())
        Assert.Equal("Pick one", selector.Prompt)
        Dim changed As New List(Of String)
        AddHandler selector.PropertyChanged, Sub(s, e) changed.Add(e.PropertyName)
        ' Setting the item it already holds raises no second PropertyChanged.
        selector.SelectedItem = "b"
        selector.SelectedItem = "b"
        Assert.Equal("b", selector.SelectedItem)
        Assert.Equal({"SelectedItem"}, changed.ToArray())
        ' Built without an item source, Items is empty, not Nothing.
        Assert.Empty(New ComboBoxSelectorViewModel(Of Integer)("None").Items)
    End Sub
End Class

Public Class SmallControlsDataPointsTests
    <Fact>
    Public Sub SuccessPercentAndHasDataComeFromTheFourCounts()
        ' SuccessPercent is success over the sum of all four counts: 3 of 5 + 3 = 8 is 37.5, shown
        ' as 38.
        Assert.Equal(38, New StateDataPointsViewModel(failCount:=5, successCount:=3).SuccessPercent)
        ' 1 of 6 + 1 + 1 = 8 is 12.5, shown as 12; with 38 above, halves round to the even
        ' neighbour.
        Assert.Equal(12, New StateDataPointsViewModel(warningCount:=6, successCount:=1, installingCount:=1).SuccessPercent)
        ' With every count zero there is no data and the percent is 0, not a division by zero.
        Dim empty As New StateDataPointsViewModel()
        Assert.False(empty.HasData)
        Assert.Equal(0, empty.SuccessPercent)
        ' Any non-zero count, installing included, makes HasData True.
        Assert.True(New StateDataPointsViewModel(installingCount:=1).HasData)
        ' Positional arguments are fail, warning, success and installing, and DataPoints lists
        ' them in that order.
        Dim points = New StateDataPointsViewModel(1, 2, 3, 4).DataPoints
        Assert.Equal({"Fail", "Warning", "Success", "Installing"}, points.Select(Function(p) p.State).ToArray())
        Assert.Equal({1, 2, 3, 4}, points.Select(Function(p) p.Value).ToArray())
        ' Equality compares all four counts, so swapping success and installing breaks it.
        Assert.True(New StateDataPointsViewModel(1, 2, 3, 4).Equals(New StateDataPointsViewModel(1, 2, 3, 4)))
        Assert.False(New StateDataPointsViewModel(1, 2, 3, 4).Equals(New StateDataPointsViewModel(1, 2, 4, 3)))
    End Sub

    <Fact>
    Public Sub ClickingAPointRaisesDataPointClickedWithItsState()
        Dim model As New StateDataPointsViewModel(1, 2, 3, 4)
        Dim names As New List(Of String)
        AddHandler model.DataPointClicked, Sub(s, e) names.Add(e.StateName)
        ' The command parameter names the state; Nothing still raises the event, with an empty
        ' StateName.
        model.DataPointClickedCommand.Execute(StateDataPointsViewModel.Warning)
        model.DataPointClickedCommand.Execute(Nothing)
        Assert.Equal({"Warning", ""}, names.ToArray())
    End Sub
End Class

Public Class SmallControlsExtraFieldTests
    Private Shared Function TextField(value As String) As ExtraFieldViewModel
        ' Builds a text field with definition id 1 and all three trailing flags False.
        Return ExtraFieldViewModel.CreateTextBox(1, "Name", value, "Main", "Tip", ExtraFieldTitleType.None, False, False, False)
    End Function

    <Fact>
    Public Sub EditingMarksDirtyAndUndoRestoresTheStoredValue()
        Dim field = TextField("old")
        Assert.False(field.IsDirty)
        ' Editing CurrentValue marks the field dirty against its stored Value.
        field.CurrentValue = "new"
        Assert.True(field.IsDirty)
        ' Undo copies the stored Value back into CurrentValue, which clears the dirty mark.
        field.UndoCommand.Execute(Nothing)
        Assert.Equal("old", field.CurrentValue)
        Assert.Equal("old", field.Value)
        Assert.False(field.IsDirty)
    End Sub

    <Fact>
    Public Sub AFieldWithNoValueCanBeBuiltAndEdited()
        ' A Nothing value is accepted: the field starts clean and can be set back to Nothing.
        Dim field = TextField(Nothing)
        Assert.False(field.IsDirty)
        field.CurrentValue = "new"
        Assert.True(field.IsDirty)
        field.CurrentValue = Nothing
        Assert.Null(field.CurrentValue)
    End Sub

    <Fact>
    Public Sub SaveStoresTheEditedValue()
        Dim field = TextField("old")
        field.CurrentValue = "new"
        ' Save copies CurrentValue into Value, so a later Undo has nothing older to return to.
        field.SaveCommand.Execute(Nothing)
        Assert.Equal("new", field.Value)
        Assert.False(field.IsDirty)
        field.UndoCommand.Execute(Nothing)
        Assert.Equal("new", field.CurrentValue)
    End Sub

    <Fact>
    Public Sub ComboTextFollowsTheCurrentKey()
        Dim items As New Dictionary(Of String, String) From {{"1", "One"}, {"2", "Two"}}
        ' CurrentComboText is the item pair whose key equals CurrentValue, here "1" and One.
        Dim field = ExtraFieldViewModel.CreateComboBox(2, "Pick", "1", "Main", "", ExtraFieldTitleType.None, False, False, items)
        Assert.Equal(New KeyValuePair(Of String, String)("1", "One"), field.CurrentComboText)
        Dim changed As New List(Of String)
        AddHandler field.PropertyChanged, Sub(s, e) changed.Add(e.PropertyName)
        ' Setting a pair stores its key as CurrentValue, which marks the field dirty and reports
        ' CurrentComboText changed.
        field.CurrentComboText = New KeyValuePair(Of String, String)("2", "Two")
        Assert.Equal("2", field.CurrentValue)
        Assert.True(field.IsDirty)
        Assert.Contains("CurrentComboText", changed)
        ' A value that is not a pair is ignored and CurrentValue keeps "2".
        field.CurrentComboText = "not a pair"
        Assert.Equal("2", field.CurrentValue)
        ' A key missing from the items gives the default, empty pair.
        field.CurrentValue = "9"
        Assert.Equal(New KeyValuePair(Of String, String), field.CurrentComboText)
    End Sub

    <Fact>
    Public Sub FactoriesGiveEachKindItsEditorType()
        ' With these flags the text field is password, read-only and viewable.
        Dim text = ExtraFieldViewModel.CreateTextBox(1, "Pin", "1234", "Main", "", ExtraFieldTitleType.None, True, False, True)
        Assert.Equal(ExtraFieldType.Text, text.Type)
        Assert.True(text.IsPassword)
        Assert.True(text.IsReadOnly)
        Assert.True(text.IsViewableEDF)
        ' Combo fields have type Popup and are not viewable here.
        Dim combo = ExtraFieldViewModel.CreateComboBox(2, "Pick", "1", "Main", "", ExtraFieldTitleType.None, False, False, New Dictionary(Of String, String))
        Assert.Equal(ExtraFieldType.Popup, combo.Type)
        Assert.False(combo.IsViewableEDF)
        ' A check box keeps its Boolean value, and its first argument becomes
        ' ExtraFieldDefinitionId.
        Dim check = ExtraFieldViewModel.CreateCheckBox(3, "Done", True, "Main", "", ExtraFieldTitleType.None, False, True)
        Assert.Equal(ExtraFieldType.YesNo, check.Type)
        Assert.False(check.IsEncrypted)
        Assert.Equal(True, check.CurrentValue)
        Assert.Equal(3, check.ExtraFieldDefinitionId)
    End Sub

    <Fact>
    Public Sub EncryptedValueIsDecryptedOnLoad()
        Dim cipherText As String
        ' Builds the stored form the field reads: a random IV followed by AES output under the
        ' default mode and padding, all Base64-encoded.
        Using aes As Aes = Aes.Create(), sha = SHA256.Create()
            ' The key is the 32-byte SHA-256 hash of the UTF-8 passphrase, so the field must
            ' derive its key the same way to decrypt.
            aes.Key = sha.ComputeHash(Encoding.UTF8.GetBytes("<ENCRYPTION_KEY_PLACEHOLDER>"))
            aes.GenerateIV()
            Dim plain = Encoding.UTF8.GetBytes("secret")
            ' The IV goes first so it can be split off before the rest is decrypted.
            cipherText = Convert.ToBase64String(aes.IV.Concat(aes.CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length)).ToArray())
        End Using
        ' With the encrypted flag set the field decrypts on load, so Value and CurrentValue both
        ' hold the plain text and the field starts clean.
        Dim field = ExtraFieldViewModel.CreateTextBox(4, "Password", cipherText, "Main", "", ExtraFieldTitleType.None, False, True, True)
        Assert.Equal("secret", field.Value)
        Assert.Equal("secret", field.CurrentValue)
        Assert.True(field.IsEncrypted)
        Assert.False(field.IsDirty)
    End Sub
End Class
