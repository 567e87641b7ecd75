' A templated WPF wizard control that steps through an observable collection of IWizardPage
' objects. Assigning Pages selects the first page. Each change of SelectedPage calls the new
' page's OnPageActivated with its index and refreshes the Back and Next commands. The Next, Back,
' Cancel and Finish commands first raise the current page's matching WizardAction with a
' CancelEventArgs, so page code can veto the step. Cancel and Finish then raise Close. Header
' content, header style and colours are dependency properties meant for the control template.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media


Namespace WizardControl


Public Class Wizard
    Inherits Control

    ''' <summary>
    ''' Close is raised by the Cancel and Finish commands when no handler vetoes them; the control
    ''' itself does nothing more to close.
    ''' </summary>
    Public Delegate Sub CloseEventHandler(sender As Object, e As EventArgs)
    Public Event Close As CloseEventHandler

    Public Sub New()
        Me.DefaultStyleKey = GetType(Wizard)
    End Sub
    Public Shared ReadOnly PagesProperty As DependencyProperty
    Public Shared ReadOnly SelectedPageProperty As DependencyProperty
    Public Shared ReadOnly HeaderContentProperty As DependencyProperty
    Public Shared ReadOnly SubHeaderContentProperty As DependencyProperty
    Public Shared ReadOnly HighlightColorProperty As DependencyProperty
    Public Shared ReadOnly SecondaryHighlightColorProperty As DependencyProperty
    Public Shared ReadOnly SidePanelColorProperty As DependencyProperty
    Public Shared ReadOnly HeaderStyleProperty As DependencyProperty

    Shared Sub New()
        ' Pages has no default, so it is Nothing until assigned. Its callback runs only when the
        ' collection instance is replaced, not when pages are added to or removed from the same
        ' collection.
        PagesProperty = DependencyProperty.Register("Pages", GetType(System.Collections.ObjectModel.ObservableCollection(Of IWizardPage)), GetType(Wizard), New PropertyMetadata(New PropertyChangedCallback(AddressOf PagesPropertyChanged)))

        SelectedPageProperty = DependencyProperty.Register("SelectedPage", GetType(IWizardPage), GetType(Wizard), New PropertyMetadata(New PropertyChangedCallback(AddressOf SelectedPageProperyChanged)))

        HeaderContentProperty = DependencyProperty.Register("HeaderContent", GetType(Object), GetType(Wizard), New PropertyMetadata("Header"))

        SubHeaderContentProperty = DependencyProperty.Register("SubHeaderContent", GetType(Object), GetType(Wizard), New PropertyMetadata("SubHeader"))

        ' The three colour defaults come from Color.FromRgb and are therefore fully opaque.
        HighlightColorProperty = DependencyProperty.Register("HighlightColor", GetType(Color), GetType(Wizard), New PropertyMetadata(Color.FromRgb(0, 188, 196)))
        SecondaryHighlightColorProperty = DependencyProperty.Register("SecondaryHighlightColor", GetType(Color), GetType(Wizard), New PropertyMetadata(Color.FromRgb(255, 255, 255)))
        SidePanelColorProperty = DependencyProperty.Register("SidePanelColor", GetType(Color), GetType(Wizard), New PropertyMetadata(Color.FromRgb(61, 58, 63)))

        ' Only HeaderStyle has a change callback; it copies the style into the control's
        ' resources.
        HeaderStyleProperty = DependencyProperty.Register("HeaderStyle", GetType(Style), GetType(Wizard), New PropertyMetadata(New PropertyChangedCallback(AddressOf HeaderStyleChanged)))

        ' Points the default style lookup at the theme style keyed by the Wizard type. The
        ' instance constructor sets the same key.
        FrameworkElement.DefaultStyleKeyProperty.OverrideMetadata(GetType(Wizard), New FrameworkPropertyMetadata(GetType(Wizard)))
    End Sub

    '----------------Dependencie properties

    Public Property Pages As System.Collections.ObjectModel.ObservableCollection(Of IWizardPage)
        Get
            Return CType(GetValue(PagesProperty), System.Collections.ObjectModel.ObservableCollection(Of IWizardPage))
        End Get
        Set(value As System.Collections.ObjectModel.ObservableCollection(Of IWizardPage))
            SetValue(PagesProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Replacing the collection always restarts at the first page. An empty collection, or none,
    ''' leaves SelectedPage as Nothing.
    ''' </summary>
    Private Shared Sub PagesPropertyChanged(depObject As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim wizardControl = CType(depObject, Wizard)

        ' If the new collection's first page is the page already selected, SelectedPage does not
        ' change. The selection callback does not run, and OnPageActivated is not called again.
        wizardControl.SelectedPage = wizardControl.Pages?.FirstOrDefault()
        ' Both commands are refreshed here, not only in the selection callback, because their
        ' CanExecute checks read Pages even when SelectedPage stays the same.
        wizardControl._moveToPrevPage.OnCanExecuteChanged()
        wizardControl._moveToNextPage.OnCanExecuteChanged()
    End Sub


    Public Property SelectedPage As IWizardPage
        Get
            Return CType(GetValue(SelectedPageProperty), IWizardPage)
        End Get
        Set(value As IWizardPage)
            SetValue(SelectedPageProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Only the newly selected page is notified. The page it replaces gets no deactivation call.
    ''' The index is -1 when the page is not in Pages or Pages is Nothing.
    ''' </summary>
    Private Shared Sub SelectedPageProperyChanged(depObject As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim wizardControl As Wizard = CType(depObject, Wizard)

        ' Activate
        Dim activatedPage As IWizardPage = TryCast(e.NewValue, IWizardPage)
        If activatedPage IsNot Nothing Then
            Dim e1 = New PageActivatedEventArgs() With {.PageIndex = If(wizardControl.Pages?.IndexOf(activatedPage), -1)}
            activatedPage.OnPageActivated(e1)
        End If

        ' Both checks compare SelectedPage with the first and last page, so each selection change
        ' can enable or disable Back and Next.
        wizardControl._moveToPrevPage.OnCanExecuteChanged()
        wizardControl._moveToNextPage.OnCanExecuteChanged()
    End Sub

    Public Property HeaderContent As Object
        Get
            Return GetValue(HeaderContentProperty)
        End Get
        Set(value As Object)
            SetValue(HeaderContentProperty, value)
        End Set
    End Property

    Public Property SubHeaderContent As Object
        Get
            Return GetValue(SubHeaderContentProperty)
        End Get
        Set(value As Object)
            SetValue(SubHeaderContentProperty, value)
        End Set
    End Property

    Public Property HighlightColor As Color
        Get
            Return CType(GetValue(HighlightColorProperty), Color)
        End Get
        Set(value As Color)
            SetValue(HighlightColorProperty, value)
        End Set
    End Property

    Public Property SecondaryHighlightColor As Color
        Get
            Return CType(GetValue(SecondaryHighlightColorProperty), Color)
        End Get
        Set(value As Color)
            SetValue(SecondaryHighlightColorProperty, value)
        End Set
    End Property

    Public Property SidePanelColor As Color
        Get
            Return CType(GetValue(SidePanelColorProperty), Color)
        End Get
        Set(value As Color)
            SetValue(SidePanelColorProperty, value)
        End Set
    End Property
    Public Property HeaderStyle As Style
        Get
            Return CType(GetValue(HeaderStyleProperty), Style)
        End Get
        Set(value As Style)
            SetValue(HeaderStyleProperty, value)
        End Set
    End Property
    Private Shared Sub HeaderStyleChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim wizardControl = TryCast(d, Wizard)
        Dim newStyle = TryCast(e.NewValue, Style)

        If wizardControl IsNot Nothing AndAlso newStyle IsNot Nothing Then
            ' Stores the style under the resource key "HeaderStyle". Setting HeaderStyle to
            ' Nothing skips this step, so the last style stays in the resources.
            wizardControl.Resources("HeaderStyle") = newStyle
        End If
    End Sub

    '--------------Commands

    Private ReadOnly _moveToNextPage As New RelayCommand(AddressOf MoveToNextPageAction, AddressOf MoveToNextPageCanExecute)
    Public ReadOnly Property MoveToNextPage As ICommand
        Get
            Return Me._moveToNextPage
        End Get
    End Property

    Private Sub MoveToNextPageAction(param As Object)
        ' Pages.Last() is compared by reference with Is. Being on the last page, or having no
        ' pages, makes Next do nothing.
        If Pages Is Nothing OrElse Pages.Count = 0 OrElse SelectedPage Is Pages.Last() Then Return

        Dim currPageIndex = Pages.IndexOf(SelectedPage)

        ' If the selected page is not in Pages, Next jumps to the first page without raising the
        ' current page's NextAction.
        If currPageIndex = -1 Then
            SelectedPage = Pages.First()

            Return
        End If

        If SelectedPage IsNot Nothing AndAlso SelectedPage.NextAction IsNot Nothing Then
            Dim e1 = New CancelEventArgs()
            ' Handlers run before the move. Setting e1.Cancel keeps the wizard on the current
            ' page.
            SelectedPage.NextAction.RaiseActionExecuted(Me, e1)

            If e1.Cancel Then Return
        End If

        ' For example, with three pages and index 0 selected, this selects index 1. The last-page
        ' guard above keeps the index from running past the end.
        SelectedPage = Pages.ElementAtOrDefault(currPageIndex + 1)
    End Sub

    Private Function MoveToNextPageCanExecute(param As Object) As Boolean
        ' A single page gives False, so Next stays disabled. With pages present but no selection,
        ' it gives True, and the action then selects the first page.
        Return (Pages IsNot Nothing) AndAlso (Pages.Count > 1) AndAlso (SelectedPage IsNot Pages.Last())
    End Function

    Private ReadOnly _moveToPrevPage As New RelayCommand(AddressOf MoveToPrevPageAction, AddressOf MoveToPrevPageCanExecute)
    Public ReadOnly Property MoveToPrevPage As ICommand
        Get
            Return Me._moveToPrevPage
        End Get
    End Property

    Private Sub MoveToPrevPageAction(param As Object)
        ' Mirrors the Next guard: being on the first page, or having no pages, makes Back do
        ' nothing.
        If Pages Is Nothing OrElse Pages.Count = 0 OrElse SelectedPage Is Pages.First() Then Return

        Dim currPageIndex = Pages.IndexOf(SelectedPage)

        If currPageIndex = -1 Then
            SelectedPage = Pages.First()

            Return
        End If

        If SelectedPage IsNot Nothing AndAlso SelectedPage.PrevAction IsNot Nothing Then
            Dim e1 = New CancelEventArgs()
            SelectedPage.PrevAction.RaiseActionExecuted(Me, e1)

            If e1.Cancel Then Return
        End If

        ' Index 0 and -1 have already returned above, so currPageIndex is at least 1 here. For
        ' example, index 2 moves to index 1.
        SelectedPage = Pages.ElementAtOrDefault(currPageIndex - 1)
    End Sub

    Private Function MoveToPrevPageCanExecute(param As Object) As Boolean
        ' Gives False for a single page or when the first page is selected.
        Return (Pages IsNot Nothing) AndAlso (Pages.Count > 1) AndAlso (SelectedPage IsNot Pages.First())
    End Function

    Private ReadOnly _cancel As New RelayCommand(AddressOf CancelAction, AddressOf CancelCanExecute)
    Public ReadOnly Property Cancel As ICommand
        Get
            Return Me._cancel
        End Get
    End Property

    Private Sub CancelAction(param As Object)
        ' Only the selected page's CancelAction can veto closing. With no page selected, Close is
        ' raised at once.
        If SelectedPage IsNot Nothing AndAlso SelectedPage.CancelAction IsNot Nothing Then
            Dim e1 As New CancelEventArgs()
            SelectedPage.CancelAction.RaiseActionExecuted(Me, e1)

            If e1.Cancel Then Return
        End If

        RaiseEvent Close(Me, EventArgs.Empty)
    End Sub

    Private Function CancelCanExecute(param As Object) As Boolean

        ' Cancel is never disabled, whatever page is shown.
        Return True
    End Function

    Private ReadOnly _finish As New RelayCommand(AddressOf FinishAction, AddressOf FinishCanExecute)
    Public ReadOnly Property Finish As ICommand
        Get
            Return Me._finish
        End Get
    End Property


    Private Sub FinishAction(param As Object)
        ' Same veto pattern as Cancel: the page's FinishAction handlers can set Cancel to keep the
        ' wizard open.
        If SelectedPage IsNot Nothing AndAlso SelectedPage.FinishAction IsNot Nothing Then
            Dim e1 As New CancelEventArgs()
            SelectedPage.FinishAction.RaiseActionExecuted(Me, e1)

            If e1.Cancel Then Return
        End If

        RaiseEvent Close(Me, EventArgs.Empty)

    End Sub

    Private Function FinishCanExecute(param As Object) As Boolean
        ' Finish is enabled only when the selected page has a FinishAction whose IsEnabled is
        ' True. With no page or no action it is False.
        Return If(SelectedPage Is Nothing OrElse SelectedPage.FinishAction Is Nothing, False, SelectedPage.FinishAction.IsEnabled)
    End Function


End Class


End Namespace
