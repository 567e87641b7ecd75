Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.ComponentModel
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Text.RegularExpressions

Namespace Controls.SearchBox
    ''' <summary>
    ''' Interaction logic for SearchBox.xaml
    ''' </summary>
    Public Class SearchBox : Implements IDisposable

#Region "Private"

        ''' <summary>
        ''' Blocks new toggles until the current storyboard completes. StoryboardPostActions resets
        ''' it.
        ''' </summary>
        Private _animationOccuring As Boolean
        ''' <summary>
        ''' Flips when an animation starts, not when it ends, so it holds the target state while the
        ''' animation runs.
        ''' </summary>
        Private isShown As Boolean

        Private _validationRules As System.Collections.IList
        Private _validationErrors As New ObservableCollection(Of ValidationError)()

        Private _regexActive As Boolean
        Private _allowedCharactersRegex As String

        ' To detect redundant calls
        Private disposedValue As Boolean
#End Region

#Region "DependencyProperties"

        ''' <summary> The <see cref="DependencyProperty"/> for the <see cref="SearchBox"/>"<see cref="SearchBox.Text"/>. </summary>
        Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(SearchBox))

        ''' <summary> The <see cref="DependencyProperty"/> for the <see cref="SearchBox"/>"<see cref="SearchBox.HintText"/>. </summary>
        Public Shared ReadOnly HintTextProperty As DependencyProperty = DependencyProperty.Register("HintText", GetType(String), GetType(SearchBox), New UIPropertyMetadata("  Search"))

        ''' <summary> The <see cref="DependencyProperty"/> for the <see cref="SearchBox"/>"<see cref="SearchBox.Collapsible"/>. </summary>
        Public Shared ReadOnly CollapsibleProperty As DependencyProperty = DependencyProperty.Register("Collapsible", GetType(Boolean), GetType(SearchBox), New PropertyMetadata(AddressOf OnCollapsibleChanged))

        ''' <summary> The <see cref="DependencyProperty"/> for the <see cref="SearchBox"/>"<see cref="SearchBox.Command"/>. </summary>
        Public Shared ReadOnly CommandProperty As DependencyProperty = DependencyProperty.Register("Command", GetType(ICommand), GetType(SearchBox))

        ''' <summary> The <see cref="DependencyProperty"/> for the <see cref="SearchBox"/>"<see cref="SearchBox.ShowClearButton"/>. </summary>
        Public Shared ReadOnly ShowClearButtonProperty As DependencyProperty = DependencyProperty.Register("ShowClearButton", GetType(Boolean), GetType(SearchBox), New PropertyMetadata(True))

        ''' <summary>The <see cref="DependencyProperty"/> for the <see cref="SearchBox"/>"<see cref="SearchBox.KeepTextAfterEnter"/>.</summary>
        Public Shared ReadOnly KeepTextAfterEnterProperty As DependencyProperty = DependencyProperty.Register("KeepTextAfterEnter", GetType(Boolean), GetType(SearchBox), New PropertyMetadata(True))

#End Region

#Region "Properties"

        ''' <summary> Gets or sets the current text of the <see cref="SearchBox"/>.</summary>
        Public Property Text() As String
            Get
                Return DirectCast(GetValue(TextProperty), String)
            End Get
            Set(ByVal value As String)
                SetValue(TextProperty, value)
            End Set
        End Property

        ''' <summary> Gets or sets the hint text of the <see cref="SearchBox"/>.</summary>
        Public Property HintText() As String
            Get
                Return DirectCast(GetValue(HintTextProperty), String)
            End Get
            Set(ByVal value As String)
                SetValue(HintTextProperty, value)
            End Set
        End Property

        ''' <summary> Defines that the <see cref="SearchBox"/> is a collapsible searchbox.</summary>
        Public Property Collapsible() As Boolean
            Get
                Return DirectCast(GetValue(CollapsibleProperty), Boolean)
            End Get
            Set(ByVal value As Boolean)
                SetValue(CollapsibleProperty, value)
            End Set
        End Property

        ''' <summary> Gets or sets the <see cref="ICommand"/>that needs to be called when the search is being <see cref="Classes.SearchBoxCommands"/></summary>
        Public Property Command() As ICommand
            Get
                Return DirectCast(GetValue(CommandProperty), ICommand)
            End Get
            Set(ByVal value As ICommand)
                SetValue(CommandProperty, value)
            End Set
        End Property

        ''' <summary> Defines that the <see cref="SearchBox"/> should show the clear button. </summary>
        Public Property ShowClearButton() As Boolean
            Get
                Return DirectCast(GetValue(ShowClearButtonProperty), Boolean)
            End Get
            Set(ByVal value As Boolean)
                SetValue(ShowClearButtonProperty, value)
            End Set
        End Property

        ''' <summary> Define what should happen when Collapsible Property has changed.</summary>
        ''' <param name="dp">The dependency property.</param>
        ''' <param name="e">The <see cref="DependencyPropertyChangedEventArgs"/> containing the event data.</param>
        Private Shared Sub OnCollapsibleChanged(ByVal dp As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
            ' A change to True collapses the text box, which starts hidden. A change back to False
            ' shows it again at its own width, since toggling needs Collapsible.
            Dim box = DirectCast(dp, SearchBox)
            If DirectCast(e.NewValue, Boolean) Then
                box.Searcher.Visibility = Visibility.Collapsed
                box.isShown = False
            Else
                box.Searcher.BeginAnimation(WidthProperty, Nothing)
                box.Searcher.Visibility = Visibility.Visible
            End If
        End Sub

        ''' <summary>Defines that the search text will be kept in the search box when enter was pressed or cleared.</summary>
        ''' <value><c>true</c> if searched text should be kept otherwise, <c>false</c>.</value>
        Public Property KeepTextAfterEnter As Boolean
            Get
                Return DirectCast(GetValue(KeepTextAfterEnterProperty), Boolean)
            End Get
            Set(ByVal value As Boolean)
                SetValue(KeepTextAfterEnterProperty, value)
            End Set
        End Property

        Public ReadOnly Property ValidationRules() As System.Collections.IList
            Get
                ' Created on first read and hooked once. Dispose reads this property, so Dispose
                ' creates the collection if nothing else used it.
                If Me._validationRules Is Nothing Then
                    Me._validationRules = New ObservableCollection(Of ValidationRule)()
                    AddHandler CType(Me._validationRules, INotifyCollectionChanged).CollectionChanged, AddressOf Me.OnValidationRulesChanged
                End If

                Return Me._validationRules
            End Get
        End Property

        ''' <summary>
        ''' Gets the validation errors.
        ''' </summary>
        ''' <value>The validation errors.</value>
        Public ReadOnly Property ValidationErrors() As ObservableCollection(Of ValidationError)
            Get
                Return Me._validationErrors
            End Get
        End Property

        Public Property AllowedCharactersRegex As String
            Get
                Return _allowedCharactersRegex
            End Get
            Set(value As String)
                _allowedCharactersRegex = value
                ' The handlers are hooked only on the first set. Later sets just swap the pattern,
                ' which both handlers read on each input. Once set, the value must not be Nothing,
                ' because Regex.IsMatch throws on a null pattern.
                If Not _regexActive Then
                    _regexActive = True
                    DataObject.AddPastingHandler(Searcher, New DataObjectPastingEventHandler(AddressOf Searcher_Pasting))
                    ' Removing before adding ensures the handler is never attached twice.
                    RemoveHandler Searcher.PreviewTextInput, AddressOf Searcher_PreviewTextInput
                    AddHandler Searcher.PreviewTextInput, AddressOf Searcher_PreviewTextInput

                End If
            End Set
        End Property

#End Region

#Region "Public methods"

        ''' <summary> Make the search box (dis)appear gradually based on <see cref="isShown"/>.</summary>
        Public Sub SwapSearchVisibility(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
            ' Clicks are ignored unless Collapsible is set, and while an animation is still
            ' running.
            If Me.Collapsible AndAlso Not _animationOccuring Then DoAnimation()
        End Sub

        ''' <summary> Set mouse cursor to desired type. </summary>
        Public Sub MouseEnteringSearchIcon(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs)
            If Me.Collapsible Then Me.Cursor = System.Windows.Input.Cursors.Hand
        End Sub

        ''' <summary> Set mouse cursor to default. </summary>
        Public Sub MouseLeavingSearchIcon(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs)
            Me.Cursor = System.Windows.Input.Cursors.Arrow
        End Sub

        ''' <summary>Fire events after the Storyboard has been completed.</summary>
        Public Sub StoryboardPostActions(ByVal sender As System.Object, ByVal e As System.EventArgs)

            ' When hiding, the text box is collapsed only if it still has focus. Otherwise it
            ' stays Visible, held at width 0 by the storyboard's default HoldEnd fill.
            If Searcher.IsFocused AndAlso Not isShown Then
                System.Windows.Input.Keyboard.ClearFocus()
                Searcher.Visibility = System.Windows.Visibility.Collapsed
            ElseIf isShown Then
                Searcher.Focus()
            End If


            ' This runs only on Completed, so a storyboard that never completes leaves toggling
            ' blocked.
            _animationOccuring = False
            Searcher.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch

        End Sub

        ''' <summary>
        ''' Resets the searchbox.
        ''' </summary>
        Public Sub Clear()
            Searcher.Clear()
        End Sub

#End Region

#Region "Private methods"

        ''' <summary> Turn the visibility of the <see cref="SearchBox"/> on or off, based on <see cref="isShown"/>.</summary>
        Private Sub DoAnimation()

            Dim WidthAnimation As New DoubleAnimation()
            Dim Conductor As New Storyboard()
            ' Uses ActualWidth minus 29 as the open width. For example, with ActualWidth 229 the
            ' box animates between 0 and 200 over 500 ms.
            WidthAnimation.Duration = New Duration(New TimeSpan(0, 0, 0, 0, 500))

            If isShown Then 'shown
                WidthAnimation.From = Me.ActualWidth - 29
                WidthAnimation.To = 0
                isShown = False
            Else 'hidden
                WidthAnimation.From = 0
                WidthAnimation.To = Me.ActualWidth - 29
                isShown = True
                ' Must be visible before Focus, since a collapsed element cannot take focus.
                Searcher.Visibility = Visibility.Visible

                Searcher.Focus()

            End If

            WidthAnimation.EasingFunction = New CubicEase() With {.EasingMode = EasingMode.EaseOut}

            ' The target is resolved by name when Begin(Me) runs, so Searcher must keep its x:Name
            ' in this control's name scope.
            Storyboard.SetTargetName(WidthAnimation, Searcher.Name)
            Storyboard.SetTargetProperty(WidthAnimation, New PropertyPath(WidthProperty))

            Conductor.Children.Add(WidthAnimation)


            ' Each toggle builds a new Storyboard, and this handler belongs only to that one.
            AddHandler Conductor.Completed, AddressOf StoryboardPostActions

            _animationOccuring = True
            ' Right alignment keeps the right edge fixed while Width changes, and
            ' StoryboardPostActions restores Stretch.
            Searcher.HorizontalAlignment = System.Windows.HorizontalAlignment.Right
            Conductor.Begin(Me)


        End Sub

        ''' <summary>
        ''' Called when the validation rules collection has changed.
        ''' </summary>
        ''' <param name="sender">The sender.</param>
        ''' <param name="e">The <see cref="System.Collections.Specialized.NotifyCollectionChangedEventArgs"/> instance containing the event data.</param>
        Private Sub OnValidationRulesChanged(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
            ' Rules are copied only when Searcher.Text already has a binding. Rules added before
            ' that binding exists are not applied.
            Dim binding As Binding = BindingOperations.GetBinding(Searcher, TextBox.TextProperty)

            If binding IsNot Nothing Then
                ' OldItems holds removed rules and NewItems added ones; each is Nothing when the
                ' change has none. For a Reset both are Nothing, which is why Dispose unhooks this
                ' handler before clearing the list.
                If e.OldItems IsNot Nothing Then
                    For Each rule As ValidationRule In e.OldItems
                        binding.ValidationRules.Remove(rule)
                    Next
                End If
                If e.NewItems IsNot Nothing Then
                    For Each rule As ValidationRule In e.NewItems
                        binding.ValidationRules.Add(rule)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Handles the Loaded event of the SearchBox.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        Private Sub SearchBox_Loaded(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Loaded
            ' Runs on every Loaded, so a box that is loaded again registers again.
            Services.WindowService.WindowService.RegisterCleanup(Me)
        End Sub

        ''' <summary>
        ''' Handles the PreviewTextInput event of the Searcher control.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="TextCompositionEventArgs" /> instance containing the event data.</param>
        Private Sub Searcher_PreviewTextInput(sender As Object, e As TextCompositionEventArgs)
            ' Handled blocks the input. Regex.IsMatch matches anywhere in the text unless the
            ' pattern is anchored.
            e.Handled = Not Regex.IsMatch(e.Text, AllowedCharactersRegex)
        End Sub

        ''' <summary>
        ''' Handles pasting event and checks every pasted character by the <see cref="AllowedCharactersRegex"/>.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="DataObjectPastingEventArgs" /> instance containing the event data.</param>
        Private Sub Searcher_Pasting(sender As Object, e As DataObjectPastingEventArgs)
            Dim text = TryCast(e.SourceDataObject.GetData(GetType(String)), String)
            ' Data with no string form is refused. The whole paste is checked with one match, so
            ' with pattern [0-9] the paste "a1" is accepted because it contains a digit.
            If text Is Nothing OrElse Not Regex.IsMatch(text, AllowedCharactersRegex) Then e.CancelCommand()

        End Sub

#End Region

#Region "IDisposable"

        ''' <summary>
        ''' Releases unmanaged and - optionally - managed resources.
        ''' </summary>
        ''' <param name="disposing"><c>True</c> to release both managed and unmanaged resources; <c>False</c> to release only unmanaged resources.</param>
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Only the first call does any work, and later calls do nothing.
            If Not disposedValue Then
                If disposing Then
                    ' Unhooked before Clear below, so the Reset notification does not reach
                    ' OnValidationRulesChanged.
                    RemoveHandler CType(Me.ValidationRules, INotifyCollectionChanged).CollectionChanged, AddressOf Me.OnValidationRulesChanged
                    RemoveHandler Searcher.PreviewTextInput, AddressOf Searcher_PreviewTextInput

                    If _regexActive Then
                        ' A new delegate with the same target and method matches the one added, so
                        ' this removes the existing handler.
                        DataObject.RemovePastingHandler(Searcher, New DataObjectPastingEventHandler(AddressOf Searcher_Pasting))

                    End If
                    Me.ValidationRules.Clear()
                End If

            End If
            disposedValue = True
        End Sub


        ''' <summary>
        ''' Releases unmanaged and managed resources.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub

#End Region


    End Class

End Namespace
