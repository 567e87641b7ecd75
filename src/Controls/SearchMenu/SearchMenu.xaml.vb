#Region "Usings"

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports EvvaLinCommon
Imports IxbeDor.Classes
Imports IxbeDor.Controls.SearchMenu.Classes
Imports IxbeDor.Controls.SearchMenu.Interfaces

#End Region

Namespace Controls.SearchMenu
''' <summary>
''' Interaction logic for SearchMenu.xaml
''' </summary>
Public Class SearchMenu : Inherits UserControl

    Private _displayedOnlyWhenSearchedList As New List(Of ISearchable)
    Private _clickDispatchCommand As ICommand = New RelayCommand(New Action(Of Object)(AddressOf ClickDispatchAction), Nothing, Nothing, False, Nothing)
    Private _focusTreeCommand As ICommand = New RelayCommand(New Action(Of Object)(AddressOf FocusTreeAction), Nothing, Nothing, False, Nothing)

    Public Sub New()
        InitializeComponent()

        ' Initialize the UI
        SetValue(SearchablesProperty, New ObjectModel.ObservableCollection(Of ISearchable))
        ' Each instance gets its own collections. A default value in the metadata would share one
        ' collection across all menus.
        SetValue(StaticsProperty, New ObjectModel.ObservableCollection(Of ISearchableStatic))
    End Sub

#Region "Dependency Properties"

    ''' <summary>
    ''' Parameter represents the "managed" collection of searchmenu controls that can be searched through. This collection may be treated in "readonly" mode as the searchmenu provides
    ''' internal methods to access the set list through the 'ApplyFilter' function
    ''' </summary>
    Public Property Searchables As ObjectModel.ObservableCollection(Of ISearchable)
        Get
            Return GetValue(SearchablesProperty)
        End Get
        Set(value As ObjectModel.ObservableCollection(Of ISearchable))
            SetValue(SearchablesProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Set a list of searchables to be managed by the searchmenu
    ''' </summary>
    ''' <param name="dp"></param>
    ''' <param name="e"></param>
    Private Shared Sub OnSearchablesChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If e.OldValue IsNot Nothing Then RemoveHandler CType(e.OldValue, ObjectModel.ObservableCollection(Of ISearchable)).CollectionChanged, AddressOf Searchables_CollectionChanged
        If e.NewValue IsNot Nothing Then
            Dim collection = CType(e.NewValue, ObjectModel.ObservableCollection(Of ISearchable))
            ' The tree shows the collection itself, so entries added later appear in it, and the
            ' handler gives them their TopLevelParent.
            AddHandler collection.CollectionChanged, AddressOf Searchables_CollectionChanged

            ' Assign top level parent to be itself for all top-level entries
            For Each searchable In collection
                ' Every nested entry at any depth gets the top-level entry it sits under as its
                ' TopLevelParent.
                AssignParent(searchable, searchable)
            Next

            CType(dp, SearchMenu).SearchablesTree.ItemsSource = collection
        End If
    End Sub

    Private Shared Sub Searchables_CollectionChanged(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems Is Nothing Then Return
        For Each searchable As ISearchable In e.NewItems
            AssignParent(searchable, searchable)
        Next
    End Sub
    ''' <summary>
    ''' A simple representation of the managed collection. ApplyFilter should be used to search through it.
    ''' </summary>
    Public Shared ReadOnly SearchablesProperty As DependencyProperty = DependencyProperty.Register(NameOf(Searchables), GetType(ObjectModel.ObservableCollection(Of ISearchable)), GetType(SearchMenu), New PropertyMetadata(AddressOf OnSearchablesChanged))


    Public Property Statics As ObjectModel.ObservableCollection(Of ISearchableStatic)
        Get
            Return GetValue(StaticsProperty)
        End Get
        Set(value As ObjectModel.ObservableCollection(Of ISearchableStatic))
            SetValue(StaticsProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Set a list of searchable statics to be managed by the searchmenu
    ''' </summary>
    ''' <param name="dp"></param>
    ''' <param name="e"></param>
    Private Shared Sub OnStaticsChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
        CType(dp, SearchMenu).StaticsList.ItemsSource = CType(e.NewValue, IEnumerable)
    End Sub
    Public Shared ReadOnly StaticsProperty As DependencyProperty = DependencyProperty.Register(NameOf(Statics), GetType(ObjectModel.ObservableCollection(Of ISearchableStatic)), GetType(SearchMenu), New PropertyMetadata(AddressOf OnStaticsChanged))


    Public Property IsOpen As Boolean
        Get
            Return GetValue(IsOpenProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsOpenProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Trigger this boolean to open/close the searchmenu
    ''' </summary>
    ''' <param name="dp"></param>
    ''' <param name="e"></param>
    Private Shared Sub OnIsOpenChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim shouldOpen = CType(e.NewValue, Boolean)
        Dim menu = CType(dp, SearchMenu)

        ' Hidden keeps the panel's layout space, unlike Collapsed.
        menu.Visibility = If(shouldOpen, Visibility.Visible, Visibility.Hidden)

        ' If closing then clear out search state on closure. If open, focus on the textbox.
        If Not shouldOpen Then
            ' If the box had text, clearing it raises TextChanged, which restores the unfiltered
            ' tree.
            menu.SearchInputTextBox.Clear()
            For Each s In menu.Searchables
                ' Collapse every family on closure
                If TypeOf s Is ISearchableFamily Then
                    Collapse(CType(s, ISearchableFamily))
                End If
            Next

            If menu.SearchablesTree.SelectedItem IsNot Nothing Then ClearSelection(menu.Searchables)
        ElseIf Not menu.SearchInputTextBox.IsKeyboardFocused Then ' when opening the searchmenu, switch the focus to the searchbox
            menu.SearchInputTextBox.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The callback does not run for the default value, so the panel stays visible until IsOpen is
    ''' first changed.
    ''' </summary>
    Public Shared ReadOnly IsOpenProperty As DependencyProperty = DependencyProperty.Register(NameOf(IsOpen), GetType(Boolean), GetType(SearchMenu), New PropertyMetadata(False, AddressOf OnIsOpenChanged))

#End Region


#Region "SearchMenu Logic"

    ''' <summary>
    ''' Entered search word
    ''' </summary>
    Private ReadOnly Property SearchText As String
        Get
            Return SearchInputTextBox.Text
        End Get
    End Property


    ''' <summary>
    ''' Click to dispatch a user's selection
    ''' </summary>
    Public ReadOnly Property ClickDispatchCommand As ICommand
        Get
            Return _clickDispatchCommand
        End Get
    End Property

    Private Sub ClickDispatchAction(param As Object)
        If param Is Nothing Then Return

        Dim s = CType(param, ISearchable)
        ' Families are highlighted too, but only results run a command and close the menu.
        s.IsSelected = True ' Highlight the node in the menu

        Dim r = TryCast(param, ISearchableResult)
        If r IsNot Nothing Then
            ' The command receives the chosen searchable as its parameter.
            If r.Command IsNot Nothing Then r.Command.Execute(param)
            ' Either way, close the menu.
            IsOpen = False
        End If
    End Sub

    Public ReadOnly Property FocusTreeCommand As ICommand
        Get
            Return _focusTreeCommand
        End Get
    End Property
    Private Sub FocusTreeAction(param As Object)
        SearchablesTree.Focus()
    End Sub

    Private Shared Sub AssignParent(searchable As ISearchable, parent As ISearchable)
        If searchable IsNot parent AndAlso TypeOf searchable Is ISearchableChild Then CType(searchable, ISearchableChild).TopLevelParent = parent

        If TypeOf searchable Is ISearchableFamily Then
            Dim f = CType(searchable, ISearchableFamily)
            For Each c In f.Children
                AssignParent(c, parent)
            Next
        End If
    End Sub
    Private Shared Sub ClearSelection(items As IEnumerable(Of ISearchable))
        For Each c In items
            c.IsSelected = False
            If TypeOf c Is ISearchableFamily Then ClearSelection(CType(c, ISearchableFamily).Children)
        Next
    End Sub
    ''' <summary>
    ''' Descendants are collapsed before the family itself.
    ''' </summary>
    Private Shared Sub Collapse(family As ISearchableFamily)
        For Each f In family.Children
            If TypeOf f Is ISearchableFamily Then
                Collapse(CType(f, ISearchableFamily))
            End If
        Next
        family.IsExpanded = False
    End Sub

#End Region

#Region "Binding Events"

    Private Async Sub SearchInputTextBox_TextChanged(sender As Object, e As TextChangedEventArgs)
        ' Below three characters the full tree is shown. Nothing is reset if it is already
        ' showing.
        If SearchText.Length < 3 Then
            If SearchablesTree.ItemsSource Is Searchables Then Return 'already set

            If SearchablesTree.SelectedItem IsNot Nothing Then ClearSelection(Searchables)
            For Each node In _displayedOnlyWhenSearchedList
                If node.IsDisplayedOnlyWhenSearched Then
                    node.IsVisible = False
                End If
            Next
            SearchablesTree.ItemsSource = Searchables
        Else
            Dim text = SearchText
            Dim filtered = Await ApplyFilter(Searchables, text)
            ' A later change of the text has set the tree already; this result is stale.
            If text <> SearchText Then Return
            SearchablesTree.ItemsSource = filtered
            ' Done to enable the treeview's bound collectionview (that tracks Selected Items) to grab the focus
            ' Otherwise, whenever the new filter is applied, scrollhost scrolls to top.  Doing this is a
            ' workaround to get the selection to not centralize on the selected child and instead un-scroll to the top.
            If filtered.Count > 0 Then
                Dim scrollViewers = HelperFunctions.GetVisualChildren(Of ScrollViewer)(SearchablesTree)
                If scrollViewers IsNot Nothing Then
                    scrollViewers.FirstOrDefault?.ScrollToTop()
                End If
            End If
        End If
    End Sub

#End Region

    Private Async Function ApplyFilter(items As IList, text As String) As Task(Of IList)
        ' Filter results
        Dim filtered As IEnumerable(Of ISearchable) = Nothing
        ' Filter is an iterator, so this only creates it off the UI thread. Each For Each below
        ' walks the tree again on the UI thread after the Await, and repeats the visibility
        ' changes Filter makes.
        Await Task.Run(Sub() filtered = Filter(items, text))

        If filtered Is Nothing Then Return Nothing

        Dim results As New List(Of ISearchable)

        ' Top level families that matched keep all of their children
        For Each i In filtered
            ' Every filtered item must implement ISearchableChild, or this cast throws. Only
            ' top-level entries have no TopLevelParent, because AssignParent skips setting it when
            ' an entry is its own parent.
            If CType(i, ISearchableChild).TopLevelParent Is Nothing AndAlso TypeOf i Is ISearchableFamily Then
                ' A matched top-level family is rebuilt with all of its children. Filter does not
                ' descend into a family that matched, so none of its children are also in
                ' filtered.
                Dim family As New SearchableFamily(i.DisplayText, i.IconValue) With {.IsExpanded = True}
                For Each child In CType(i, ISearchableFamily).Children
                    family.Children.Add(child, False)
                Next
                results.Add(family)
            ElseIf CType(i, ISearchableChild).TopLevelParent Is Nothing Then
                ' A matched top-level entry that is not a family is listed as it is.
                results.Add(i)
            End If
        Next

        ' Matching children are grouped under their top level parent
        For Each s In filtered
            Dim parent = CType(s, ISearchableChild).TopLevelParent
            If parent IsNot Nothing Then
                ' Groups are matched by title, so two top-level parents with the same DisplayText
                ' share one group.
                Dim existing = results.OfType(Of ISearchableFamily)().FirstOrDefault(Function(f) CType(f, ISearchable).DisplayText = parent.DisplayText)
                If existing IsNot Nothing Then
                    existing.Children.Add(s, False)
                Else
                    Dim family As New SearchableFamily(parent.DisplayText, parent.IconValue) With {.IsExpanded = True}
                    family.Children.Add(s, False)
                    results.Add(family)
                End If
            End If
        Next

        Return results
    End Function


    ''' <summary>
    ''' Filter through the tree for nodes that match based on searchstring from the current set of searchmenu trees
    ''' </summary>
    ''' <param name="nodes">List of nodes to look through or associated children to look through</param>
    ''' <param name="text">Text to search items for.</param>
    ''' <remarks>This takes on the responsibility of finding out when the search items are actually results. Also has to manage setting the visibility of those items based on who the visiblity commmands are shown for.</remarks>
    Private Iterator Function Filter(nodes As IList, text As String) As IEnumerable(Of ISearchable)


        For Each searchable As ISearchable In nodes

            ' Add to collection that tracks nodes that should not be shown if a search filter is not applied
            If searchable.IsDisplayedOnlyWhenSearched AndAlso Not _displayedOnlyWhenSearchedList.Contains(searchable) Then _displayedOnlyWhenSearchedList.Add(searchable)

            ' First check search item by display menu (ie group, sub group, hierarchical reference)
            ' Display the top level item. Because if children match and the parent did not, they got added under the filtered parents. Also it could have been expanded already by the user.
            If searchable.DisplayText.IndexOf(text, StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso searchable.IsDisplaySearchable Then
                searchable.IsVisible = True
                Yield searchable
            ElseIf TypeOf searchable Is ISearchableFamily Then
                For Each r In Filter(CType(searchable, ISearchableFamily).Children, text)
                    Yield r
                Next
            ElseIf TypeOf searchable Is ISearchableResult Then
                ' Then check if search item by result display menu (ie hardware, software, raw results)
                For Each k In CType(searchable, ISearchableResult).Keywords
                    If k.IndexOf(text, StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                        searchable.IsVisible = True

                        Yield searchable

                        Exit For
                    Else
                        ' Make sure we turn off visibility only for results
                        If searchable.IsDisplayedOnlyWhenSearched Then
                            searchable.IsVisible = False
                        End If
                    End If
                Next
            End If
        Next
    End Function

End Class
End Namespace
