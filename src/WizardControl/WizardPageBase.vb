' A base page view model that implements IWizardPage. Each instance owns four WizardAction objects
' captioned Back, Next, Finish and Cancel. Wizard's commands raise these before navigating or
' closing. The page forwards OnPageActivated calls to its PageActivated event.
Namespace WizardControl

Public Class WizardPageBase
    Inherits ViewModelBase
    Implements IWizardPage

    Private _title As String
    Public Property Title As String Implements IWizardPage.Title
        Get
            Return _title
        End Get
        Set(value As String)
            SetProperty(_title, value, "Title")
        End Set
    End Property

    ''' <summary>
    ''' Wizard calls this whenever the page becomes SelectedPage. PageIndex is -1 when the page is
    ''' outside the wizard's Pages.
    ''' </summary>
    Public Sub OnPageActivated(e As PageActivatedEventArgs) Implements IWizardPage.OnPageActivated
        RaiseEvent PageActivated(Me, e)
    End Sub

    Public Event PageActivated As IWizardPage.PageActivatedEventHandler Implements IWizardPage.PageActivated

    ''' <summary>
    ''' Each action is created once per page and never replaced, so handlers attached to its
    ''' ActionExecuted event stay attached for the page's lifetime.
    ''' </summary>
    Private ReadOnly _prevAction As New WizardAction("Back")
    Public ReadOnly Property PrevAction As WizardAction Implements IWizardPage.PrevAction
        Get
            Return Me._prevAction
        End Get
    End Property

    Private ReadOnly _nextAction As New WizardAction("Next")
    Public ReadOnly Property NextAction As WizardAction Implements IWizardPage.NextAction
        Get
            Return Me._nextAction
        End Get
    End Property

    Private ReadOnly _finishAction As New WizardAction("Finish")
    Public ReadOnly Property FinishAction As WizardAction Implements IWizardPage.FinishAction
        Get
            Return Me._finishAction
        End Get
    End Property

    Private ReadOnly _cancelAction As New WizardAction("Cancel")
    Public ReadOnly Property CancelAction As WizardAction Implements IWizardPage.CancelAction
        Get
            Return Me._cancelAction
        End Get
    End Property
    ''' <summary>
    ''' A plain backing field with no change notification, unlike Title. This class never sets it,
    ''' and it is separate from Wizard.Pages.
    ''' </summary>
    Private _Pages As IEnumerable(Of IWizardPage)
    Public Property Pages() As IEnumerable(Of IWizardPage) Implements IWizardPage.Pages
        Get
            Return _Pages
        End Get
        Set(ByVal value As IEnumerable(Of IWizardPage))
            _Pages = value
        End Set
    End Property
End Class

End Namespace
