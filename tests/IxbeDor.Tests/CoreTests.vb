Imports System.Collections.Specialized
Imports System.ComponentModel
Imports IxbeDor.Classes
Imports IxbeDor.Interfaces
Imports Xunit

Public Class BindableCollectionTests
    ''' <summary>
    ''' Records the Action of each CollectionChanged event in the order raised, so a test can
    ''' compare the whole sequence or assert that none came.
    ''' </summary>
    Private Shared Function Watch(c As BindableCollection(Of Integer)) As List(Of NotifyCollectionChangedAction)
        Dim events As New List(Of NotifyCollectionChangedAction)
        AddHandler c.CollectionChanged, Sub(s, e) events.Add(e.Action)
        Return events
    End Function

    <Fact>
    Public Sub SilentCallsRaiseNoCollectionEvents()
        ' Each silent call (last argument True) still changes the contents: {1,2} grows to
        ' {1,2,3}, then {1,2,3,4,5}; Move(0,4) gives {2,3,4,5,1}; ReplaceWith leaves {7,8,9};
        ' Clear empties it, and no event is recorded.
        Dim c As New BindableCollection(Of Integer)({1, 2})
        Dim events = Watch(c)
        c.Add(3, True)
        c.AddRange({4, 5}, True)
        c.Move(0, 4, True)
        c.ReplaceWith({7, 8, 9}, True)
        Assert.Equal({7, 8, 9}, c.ToArray())
        c.Clear(True)
        Assert.Empty(c)
        Assert.Empty(events)
    End Sub

    <Fact>
    Public Sub LoudCallsRaiseOneEventEachAndReplaceRaisesOneReset()
        Dim c As New BindableCollection(Of Integer)({1})
        Dim events = Watch(c)
        ' Add(2) gives one Add, AddRange of two items gives one Add per item, and Move gives Move;
        ' ReplaceWith and Clear each give a single Reset instead of per-item events.
        c.Add(2)
        c.AddRange({3, 4})
        ' Moving index 0 to 3 on {1,2,3,4} takes 1 out and reinserts it last, giving {2,3,4,1}.
        c.Move(0, 3)
        Assert.Equal({2, 3, 4, 1}, c.ToArray())
        c.ReplaceWith({5, 6})
        c.Clear()
        Assert.Equal({NotifyCollectionChangedAction.Add, NotifyCollectionChangedAction.Add, NotifyCollectionChangedAction.Add,
                      NotifyCollectionChangedAction.Move, NotifyCollectionChangedAction.Reset, NotifyCollectionChangedAction.Reset}, events.ToArray())
    End Sub

    <Fact>
    Public Sub SilentCallKeepsTheCallersSuppression()
        Dim c As New BindableCollection(Of Integer)
        Dim events = Watch(c)
        c.SuppressCollectionChanged = True
        c.AddRange({1, 2}, True)
        ' A silent call puts back the suppression it found instead of setting it to False, so the
        ' caller's True survives and the loud ReplaceWith after it raises nothing either.
        Assert.True(c.SuppressCollectionChanged)
        c.ReplaceWith({3})
        Assert.Empty(events)
        Assert.Throws(Of ArgumentNullException)(Sub() c.ReplaceWith(Nothing))
    End Sub
End Class

Public Class ContextMenuHelperTests
    Private Shared ReadOnly Allowed As New RelayCommand(Sub(p) Return)
    ''' <summary>
    ''' As RelayCommandTests shows, the arguments are the action, canExecute, mayExecute and whether
    ''' MayExecute can change; this mayExecute is always False.
    ''' </summary>
    Private Shared ReadOnly Forbidden As New RelayCommand(Sub(p) Return, Nothing, Function(p) False, True)

    Private Shared Function Menu(header As String, ParamArray children As IContextMenuItem()) As ContextMenuItem
        Dim item As New ContextMenuItem(header, selectionMode:=IContextMenuItem.SubItemSelectionMode.Single)
        item.Children.AddRange(children)
        Return item
    End Function

    <Fact>
    Public Sub SanitizeDropsForbiddenItemsEmptySubmenusAndStraySeparators()
        Dim header As New ContextMenuHeader("Title")
        Dim items As IContextMenuItem() = {
            New ContextMenuSeparator(),
            header,
            New ContextMenuItem("Open", Allowed),
            New ContextMenuSeparator(),
            New ContextMenuItem("Delete", Forbidden),
            New ContextMenuSeparator(),
            Menu("Empty", New ContextMenuItem("Nope", Forbidden)),
            Menu("More", New ContextMenuSeparator(), New ContextMenuItem("A", Allowed), New ContextMenuItem("B", Allowed)),
            New ContextMenuSeparator()}

        ' Traced: the leading separator goes; Delete goes as forbidden; the two separators that
        ' flanked it collapse into one; Empty goes because its only child is forbidden; More loses
        ' its leading separator; the trailing separator goes.
        Dim result = ContextMenuHelper.Sanitize(items).ToList()

        Assert.Equal({"Title", "Open", Nothing, "More"}, result.Select(Function(i) i.Header).ToArray())
        Assert.Same(header, result(0))
        Assert.IsAssignableFrom(Of IContextMenuSeparator)(result(2))
        Dim more = result(3)
        ' More comes back as a new item, whereas the header is the same instance; the copy's
        ' children point back to the copy as Parent, and it keeps Single selection.
        Assert.NotSame(items(7), more)
        Assert.Equal({"A", "B"}, more.Children.Select(Function(i) i.Header).ToArray())
        Assert.All(more.Children, Sub(child) Assert.Same(more, child.Parent))
        Assert.Equal(IContextMenuItem.SubItemSelectionMode.Single, more.SelectionMode)
        Assert.Empty(ContextMenuHelper.Sanitize(Nothing))
    End Sub

    <Fact>
    Public Sub ASelectionOnASanitizedLeafIsSeenOnTheHostsItemAtTheNextOpening()
        Dim host = Menu("Mode", New ContextMenuItem("A", Allowed), New ContextMenuItem("B", Allowed))
        Dim leaf = ContextMenuHelper.Sanitize({host}).Single().Children(1)
        Assert.Equal(IContextMenuItem.SubItemSelectionMode.Single, leaf.Parent.SelectionMode)
        ' Selecting on the copy has to reach the host's own child, since the next Sanitize starts
        ' from the host again and must show B selected.
        leaf.IsSelected = True
        Assert.True(host.Children(1).IsSelected)
        Assert.True(ContextMenuHelper.Sanitize({host}).Single().Children(1).IsSelected)
    End Sub

    <Fact>
    Public Sub SanitizeTreatsAThrowingPermissionCheckAsForbidden()
        ' This mayExecute throws, because ToString is called on Nothing; Sanitize must catch it,
        ' drop the item, and log with the item's header as additional info.
        Dim throwing As New RelayCommand(Sub(p) Return, Nothing, Function(p) CBool(CObj(Nothing).ToString()), True)
        Dim logged As New List(Of String)
        Logger.Instance = New ListLogger(logged)
        Try
            Assert.Empty(ContextMenuHelper.Sanitize({New ContextMenuItem("Boom", throwing)}))
            Assert.Equal({"ITEM_HEADER=Boom"}, logged.ToArray())
        Finally
            ' Logger.Instance is shared across tests, so it is cleared in Finally even when an
            ' assertion fails, keeping later tests from logging into this list.
            Logger.Instance = Nothing
        End Try
    End Sub

    Private Class ListLogger
        Implements IPresentationLogger
        Private ReadOnly _lines As List(Of String)
        Public Sub New(lines As List(Of String))
            _lines = lines
        End Sub
        ''' <summary>
        ''' Only the additional info is kept; the exception itself is ignored.
        ''' </summary>
        Public Sub LogException(ex As Exception, additionalInfo As String) Implements IPresentationLogger.LogException
            _lines.Add(additionalInfo)
        End Sub
    End Class
End Class

Public Class RelayCommandTests
    <Fact>
    Public Sub ExecuteCanExecuteAndMayExecuteUseTheirDelegates()
        Dim ran As New List(Of Object)
        ' canExecute needs a non-Nothing parameter, mayExecute needs exactly ok, and True marks
        ' MayExecute as able to change.
        Dim command As New RelayCommand(Sub(p) ran.Add(p), Function(p) p IsNot Nothing, Function(p) CStr(p) = "ok", True)
        Assert.False(command.CanExecute(Nothing))
        Assert.True(command.CanExecute("x"))
        Assert.True(command.MayExecute("ok"))
        Assert.False(command.MayExecute("no"))
        Assert.True(command.MayExecuteChanges)
        command.Execute("ok")
        Assert.Equal({"ok"}, ran.ToArray())
    End Sub

    <Fact>
    Public Sub WithoutDelegatesItMayAlwaysRunAndAfterDisposeItCannot()
        Dim disposed = 0
        Dim ran = 0
        ' With neither check given, both pass. The last argument runs on Dispose; two Dispose
        ' calls must run it once, and afterwards Execute does nothing and CanExecute is False.
        Dim command As New RelayCommand(Sub(p) ran += 1, Nothing, Nothing, False, Sub() disposed += 1)
        Assert.True(command.CanExecute(Nothing))
        Assert.True(command.MayExecute(Nothing))
        Assert.False(command.MayExecuteChanges)
        command.Dispose()
        command.Dispose()
        command.Execute(Nothing)
        Assert.False(command.CanExecute(Nothing))
        Assert.Equal(0, ran)
        Assert.Equal(1, disposed)
    End Sub
End Class

Public Class NotifyTaskCompletionTests
    <Fact>
    Public Async Function RaisesTheOutcomeOfASuccessfulTask() As Task
        Dim source As New TaskCompletionSource(Of Integer)
        ' The task stays pending so the start state can be read: not completed, and Result at the
        ' Integer default 0.
        Dim watcher As New NotifyTaskCompletion(Of Integer)(source.Task)
        Dim changed As New List(Of String)
        AddHandler watcher.PropertyChanged, Sub(s, e) changed.Add(e.PropertyName)
        Assert.True(watcher.IsNotCompleted)
        Assert.Equal(0, watcher.Result)
        source.SetResult(42)
        Await watcher.TaskCompletion
        Assert.Equal(42, watcher.Result)
        Assert.True(watcher.IsSuccessfullyCompleted)
        ' After SetResult(42) the watcher must announce these five names, in this order, by the
        ' time TaskCompletion finishes.
        Assert.Equal({"Status", "IsCompleted", "IsNotCompleted", "IsSuccessfullyCompleted", "Result"}, changed.ToArray())
    End Function

    <Fact>
    Public Async Function SwallowsAFaultAndExposesItsMessage() As Task
        Dim source As New TaskCompletionSource(Of String)
        Dim watcher As New NotifyTaskCompletion(Of String)(source.Task)
        source.SetException(New InvalidOperationException("broken"))
        ' The fault does not surface from the await; it shows as IsFaulted with the set
        ' exception's own message, and Result stays Nothing.
        Await watcher.TaskCompletion
        Assert.True(watcher.IsFaulted)
        Assert.Equal("broken", watcher.ErrorMessage)
        Assert.Null(watcher.Result)
    End Function
End Class

Public Class ConstantsTests
    <Fact>
    Public Sub TileMapsRoundTripExceptForSharedGuids()
        For Each pair In Constants.DataTileCoreGuidToEnumDict
            ' Every GUID-to-tile entry must map back to the same GUID, but not the other way:
            ' Backup maps to the remote backup GUID, and HardDrives shares its GUID with Storage,
            ' which the reverse map resolves to Storage.
            Assert.Equal(pair.Key, Constants.DataTileEnumToGuidDict(pair.Value))
        Next
        Assert.Equal(Constants.RemoteBackupTileGUID, Constants.DataTileEnumToGuidDict(Constants.ComputerScreenDataTile.Backup))
        Assert.Equal(Constants.ComputerScreenDataTile.Storage, Constants.DataTileCoreGuidToEnumDict(Constants.DataTileEnumToGuidDict(Constants.ComputerScreenDataTile.HardDrives)))
        Assert.Equal(Guid.Empty, Constants.DataTileEnumToGuidDict(Constants.ComputerScreenDataTile.GenericPlugin))
        Assert.False(Constants.DataTileCoreGuidToEnumDict.ContainsKey(Guid.Empty))
        ' One forward entry per enum member, GenericPlugin included.
        Assert.Equal([Enum].GetValues(GetType(Constants.ComputerScreenDataTile)).Length, Constants.DataTileEnumToGuidDict.Count)
    End Sub
End Class

Public Class ViewModelBaseTests
    Private Class Sample
        Inherits ViewModelBase
        Private _name As String
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                ' SetProperty's result is kept so the test can see the second, identical
                ' assignment return False and raise no event.
                Changed = SetProperty(_name, value)
            End Set
        End Property
        Public Property Changed As Boolean
    End Class

    <Fact>
    Public Sub SetPropertyNotifiesOnlyRealChanges()
        Dim vm As New Sample()
        Dim names As New List(Of String)
        AddHandler vm.PropertyChanged, Sub(s, e) names.Add(e.PropertyName)
        vm.Name = "a"
        Assert.True(vm.Changed)
        vm.Name = "a"
        Assert.False(vm.Changed)
        Assert.Equal({"Name"}, names.ToArray())
    End Sub
End Class
