Imports System.ComponentModel

Namespace WizardControl
    ''' <summary>
    ''' Modeluje strone na listy
    ''' </summary>
    Public Interface IWizardPage
        Inherits INotifyPropertyChanged

        ''' <summary>
        ''' Ten string bedzie pokazDYwany jako TytuL
        ''' </summary>
        Property Title As String
        ''' <summary>
        ''' Actions for the Next, Previous, Cancel and Finish steps. They are read-only, so each
        ''' page supplies its own.
        ''' </summary>
        ReadOnly Property NextAction As WizardAction
        ReadOnly Property PrevAction As WizardAction
        ReadOnly Property CancelAction As WizardAction
        ReadOnly Property FinishAction As WizardAction

        ''' <summary>
        ''' Pokazywane podstrony.
        ''' </summary>
        Property Pages As IEnumerable(Of IWizardPage)

        ''' <summary>
        ''' Akcja do wykonania przy przejsciu na nowa strone.
        ''' </summary>
        Sub OnPageActivated(e As PageActivatedEventArgs)

        ''' <summary>
        ''' Zdarzenie informujące o zmianie widocznej podstrony.
        ''' </summary>
        Event PageActivated(sender As Object, e As PageActivatedEventArgs)
    End Interface
End Namespace
