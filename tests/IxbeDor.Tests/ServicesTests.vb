Imports System.ComponentModel
Imports System.Windows.Input
Imports IxbeDor.Classes
Imports IxbeDor.Services.CommandService
Imports IxbeDor.Services.CommandService.Interfaces
Imports IxbeDor.Services.WindowService.Classes
Imports IxbeDor.Services.WindowService.Interfaces
Imports IxbeDor.Services.WindowService.Templates.ViewModels
Imports IxbeDor.WizardControl
Imports Xunit
Imports WsEnums = IxbeDor.Services.WindowService.Enums

''' <summary>
''' Key and two distinct commands are shared by both tests so Same can tell which command a lookup
''' returned.
''' </summary>
Public Class ServicesCommandServiceTests
    Private Shared ReadOnly Key As Guid = Guid.NewGuid()
    Private Shared ReadOnly First As ICommand = New RelayCommand(Sub(p) Return)
    Private Shared ReadOnly Second As ICommand = New RelayCommand(Sub(p) Return)

    <Fact>
    Public Sub RegistersLooksUpReplacesAndRemovesCommands()
        Dim service As ICommandService = New CommandService()
        ' TryAddComand succeeds once per key; a second add with the same key returns False and
        ' keeps the first command.
        Assert.True(service.TryAddComand(Key, First))
        Assert.False(service.TryAddComand(Key, Second))
        Assert.Same(First, service.GetCommand(Key))
        ' AddOrUpdateCommand replaces the command already stored under the key.
        service.AddOrUpdateCommand(Key, Second)
        Dim found As ICommand = Nothing
        Assert.True(service.TryGetCommand(Key, found))
        Assert.Same(Second, found)
        Assert.True(service.Exists(Key))
        Assert.Equal(1, service.Count())
        service.Remove(Key)
        ' After Remove, TryGetCommand returns False and sets its out argument to Nothing.
        Assert.False(service.TryGetCommand(Key, found))
        Assert.Null(found)
        Assert.Equal(0, service.Count())
    End Sub

    <Fact>
    Public Sub MissingKeysThrowNotFoundAndEmptyKeysOrCommandsAreRejected()
        ' The constructor takes existing key and command pairs, readable through the default
        ' indexer.
        Dim service As New CommandService({New KeyValuePair(Of Guid, ICommand)(Key, First)})
        Assert.Same(First, service(Key))
        Dim missing = Guid.NewGuid()
        ' An unknown key throws CommandNotFoundException, whose Guid property holds that key.
        Assert.Equal(missing, Assert.Throws(Of CommandNotFoundException)(Function() service.GetCommand(missing)).Guid)
        ' Guid.Empty and a Nothing command are rejected with ArgumentNullException, by Exists as
        ' well as by the add methods.
        Assert.Throws(Of ArgumentNullException)(Sub() service.AddOrUpdateCommand(Guid.Empty, First))
        Assert.Throws(Of ArgumentNullException)(Function() service.TryAddComand(Guid.NewGuid(), Nothing))
        Assert.Throws(Of ArgumentNullException)(Function() service.Exists(Guid.Empty))
        ' RemoveAll clears every entry.
        service.RemoveAll()
        Assert.False(service.Exists(Key))
    End Sub
End Class

Public Class ServicesDialogButtonTests
    ''' <summary>
    ''' Renders each button as Header=DialogResult so a whole provider fits one array assertion.
    ''' </summary>
    Private Shared Function Describe(provider As IDialogButtonProvider) As String()
        Return provider.Buttons.Select(Function(b) $"{b.Header}={b.DialogResult}").ToArray()
    End Function

    <Fact>
    Public Sub GenerateInfersOkAndCancelFromTwoCaptionsOrPairsCaptionsWithResults()
        ' Two captions alone map, in order, to Ok and Cancel.
        Assert.Equal({"Apply=Ok", "Discard=Cancel"}, Describe(ButtonProviderGenerator.Generate({"Apply", "Discard"})))
        ' With a result list, captions and results pair by position, and the provider has
        ' ShowClose False.
        Dim paired = ButtonProviderGenerator.Generate({"A", "B", "C"}, {WsEnums.DialogResult.Yes, WsEnums.DialogResult.No, WsEnums.DialogResult.Save})
        Assert.Equal({"A=Yes", "B=No", "C=Save"}, Describe(paired))
        Assert.False(paired.ShowClose)
    End Sub

    <Fact>
    Public Sub GenerateRejectsCaptionsItCannotPair()
        ' One caption cannot be inferred, and two captions with one result cannot pair; both throw
        ' ArgumentException.
        Assert.Throws(Of ArgumentException)(Function() ButtonProviderGenerator.Generate({"Only"}))
        Assert.Throws(Of ArgumentException)(Function() ButtonProviderGenerator.Generate({"A", "B"}, {WsEnums.DialogResult.Ok}))
    End Sub
End Class

Public Class ServicesInputBoxViewModelTests
    <Fact>
    Public Sub DefaultButtonIsEnabledOnlyWithInput()
        ' The last argument is the default button's caption; captions show upper-cased and a
        ' CANCEL button follows.
        Dim box As New InputBoxViewModel(WsEnums.InputBoxType.SingleLine, "Name?", Nothing, Nothing, "rename")
        Assert.Equal({"RENAME", "CANCEL"}, box.Buttons.Select(Function(b) b.Header).ToArray())
        Dim submit = box.Buttons(0)
        Assert.Equal(WsEnums.DialogResult.Save, submit.DialogResult)
        ' The submit button stays disabled until UserInput holds something other than whitespace,
        ' while Cancel is always enabled.
        Assert.False(submit.CanExecute)
        box.UserInput = "   "
        Assert.False(submit.CanExecute)
        box.UserInput = "x"
        Assert.True(submit.CanExecute)
        Assert.True(box.Buttons(1).CanExecute)
    End Sub

    <Fact>
    Public Sub EmptyQuestionIsHiddenBlankCaptionFallsBackAndDisposeEmptiesTheButtons()
        ' An empty question hides the question, and a blank caption falls back to SUBMIT.
        Dim box As IInputBoxViewModel = New InputBoxViewModel(WsEnums.InputBoxType.Masked, "", "seed", Nothing, " ")
        Assert.False(box.ShowQuestion)
        Assert.Equal("SUBMIT", box.Buttons(0).Header)
        ' Dispose empties Buttons.
        box.Dispose()
        Assert.Empty(box.Buttons)
    End Sub

    <Fact>
    Public Sub ReadOnlyBoxGetsOneOkButtonWithItsCaptionAsGiven()
        ' A read-only box gets only an Ok button, its caption kept as passed rather than
        ' upper-cased; with no caption it reads OK.
        Dim box As New InputBoxViewModel(WsEnums.InputBoxType.MultiLine, "Log", "text", Nothing, "close", True)
        Assert.Equal({"close=Ok"}, box.Buttons.Select(Function(b) $"{b.Header}={b.DialogResult}").ToArray())
        Assert.True(box.Buttons(0).CanExecute)
        Assert.Equal("OK", New InputBoxViewModel(WsEnums.InputBoxType.MultiLine, "Log", isReadOnly:=True).Buttons(0).Header)
    End Sub
End Class

Public Class ServicesWizardTests
    <Fact>
    Public Sub PageActionsCanVetoAndEachPageOwnsThem()
        Dim page As New WizardPageBase()
        ' A handler setting Cancel lets a page action veto; the caller sees it on the same args
        ' object after RaiseActionExecuted returns.
        AddHandler page.NextAction.ActionExecuted, Sub(s, e) e.Cancel = True
        Dim args As New CancelEventArgs()
        page.NextAction.RaiseActionExecuted("wizard", args)
        Assert.True(args.Cancel)
        Dim activated As New List(Of Integer)
        AddHandler page.PageActivated, Sub(s, e) activated.Add(e.PageIndex)
        ' OnPageActivated raises PageActivated with the given args, so handlers receive its
        ' PageIndex.
        page.OnPageActivated(New PageActivatedEventArgs() With {.PageIndex = 2})
        Assert.Equal({2}, activated.ToArray())
        ' Each WizardPageBase owns its actions: disabling one page's FinishAction leaves a new
        ' page's enabled.
        page.FinishAction.IsEnabled = False
        Assert.True(New WizardPageBase().FinishAction.IsEnabled)
    End Sub
End Class
