' Implements the code-behind of a button that either runs its view model's command or, in menu
' mode, opens a dropdown context menu built from the view model's children. When the DataContext
' changes, it links each nested item to its parent, updates the button's enabled or visible state
' and follows later changes to the children list. A left press opens the menu below the button, or
' closes it if it is already open; a left release on a menu item toggles or moves selection by the
' parent's selection mode. Loading registers the control for cleanup, and Dispose detaches the
' collection handler.
Option Strict On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports IxbeDor.Classes
Imports IxbeDor.Controls.ComboButton.Classes
Imports IxbeDor.Controls.ComboButton.Interfaces
Imports IxbeDor.Interfaces
Imports IxbeDor.Services


Namespace Controls.ComboButton

<System.Windows.Markup.ContentProperty("CustomContent")>  _
Partial Public Class ComboButton
    Implements IDisposable
    Sub New()
        InitializeComponent()

        AddHandler Loaded, AddressOf ComboButton_Loaded
    End Sub

#Region "Properties"

    Private ReadOnly Property ViewModel As IComboButtonViewModel
        Get
            Return CType(DataContext, IComboButtonViewModel)
        End Get
    End Property

#Region "DropdownPlacement"

    Public Property DropdownPlacement As Enums.DropdownPlacement = Enums.DropdownPlacement.BottomLeft

#End Region

#Region "DropdownOffsets"

    Public Property DropdownHorizontalOffset As Double = 0.0

    Public Property DropdownVerticalOffset As Double = 0.0

#End Region

#Region "IconHeight"

    Public Property IconHeight As Double = 15.0

#End Region

#Region "IconWidth"

    Public Property IconWidth As Double = 15.0

#End Region

#Region "CustomContent"

    Public Property CustomContent As FrameworkElement

#End Region

    Private Property OpenMenu As ContextMenu

    ''' <summary>
    ''' Tracks whether the menu opened here is still showing; set on open and cleared by the Closed
    ''' handler.
    ''' </summary>
    Private _isMenuOpen As Boolean

#End Region

#Region "Events"

    Private Sub ComboButton_PreviewMouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        ' A press while the menu is open closes it and is marked handled, so the press is not
        ' routed on to the button.
        If _isMenuOpen Then
            OpenMenu.IsOpen = False
            OpenMenu = Nothing
            e.Handled = True
        ElseIf ViewModel.Command Is Nothing OrElse RootButton.IsEnabled Then
            ' Only a non-empty children list outside command mode opens a menu; otherwise the
            ' press is left unhandled.
            If ViewModel.Children IsNot Nothing AndAlso ViewModel.Children.Count <> 0 AndAlso ViewModel.Mode <> IComboButtonViewModel.ComboButtonMode.Command Then
                ' Copies the view model's command parameter onto every item at every depth before
                ' the menu shows them.
                Call InfectMenuItemsWithCommandParameter(ViewModel.Children)

                ' Relative placement with a vertical offset of ActualHeight puts the menu's top at
                ' the button's bottom, moved down further by DropdownVerticalOffset. A 24-pixel
                ' button opens it 24 pixels below its top-left corner when that offset is 0.
                Dim menu As New ContextMenu() With { _
                        .ItemsSource = ContextMenuHelper.Sanitize(ViewModel.Children), _
                        .PlacementTarget = Me, _
                        .Placement = Primitives.PlacementMode.Relative, _
                        .HorizontalOffset = 0.0, _
                        .VerticalOffset = Me.ActualHeight + Me.DropdownVerticalOffset _
                    }

                If DropdownPlacement = Enums.DropdownPlacement.BottomRight Then
                    ' Shifts the menu left by its minimum width less the button width: with a 200
                    ' minimum and a 50-pixel button the offset is -150 plus
                    ' DropdownHorizontalOffset, aligning the right edges at that width.
                    menu.HorizontalOffset = -UIConstant_ContextMenuMinWidth + ActualWidth + Me.DropdownHorizontalOffset
                End If

                ' The Closed handler clears _isMenuOpen and removes itself, so the discarded menu
                ' holds no handler back to this control.
                AddHandler menu.Closed, AddressOf RootButton_ContextMenu_Closed
                menu.IsOpen = True
                OpenMenu = menu
                _isMenuOpen = True

                e.Handled = True
            End If
        End If
    End Sub

    Private Sub MenuItem_PreviewMouseLeftButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        ' Walks up from the element actually clicked to its nearest MenuItem; comparing that with
        ' sender lets only the innermost item act, since the tunnelling event also passes through
        ' outer items.
        Dim menuItem As MenuItem = HelperFunctions.TryFindParent(Of MenuItem)(CType(e.OriginalSource, DependencyObject), True)
        If sender Is menuItem Then
            Dim item As IContextMenuItem = CType(CType(sender, MenuItem).DataContext, IContextMenuItem)

            ' Headers, separators and items with sub-items swallow the release and change no
            ' selection.
            If TypeOf item Is IContextMenuHeader OrElse TypeOf item Is IContextMenuSeparator OrElse item.Children.Count > 0 Then
                e.Handled = True
                Return
            End If

            Dim parent As IContextMenuItem = item.Parent
            ' Top-level items and items whose parent allows no selection fall through unhandled.
            If parent Is Nothing OrElse parent.SelectionMode = IContextMenuItem.SubItemSelectionMode.None Then Return

            If parent.SelectionMode = IContextMenuItem.SubItemSelectionMode.Multiple Then
                item.IsSelected = Not item.IsSelected
            Else
                item.IsSelected = True
                ' Single mode: after selecting the item, the loop clears the first other selected
                ' sibling and stops, so at most one earlier selection is cleared.
                For Each i As IContextMenuItem In parent.Children
                    If i IsNot item Then
                        If i.IsSelected Then
                            i.IsSelected = False
                            Exit Sub
                        End If
                    End If
                Next
            End If
        End If
    End Sub

#End Region

#Region "Methods and Things"

    Private Sub RootButton_ContextMenu_Closed(ByVal sender As Object, ByVal e As EventArgs)
        RemoveHandler DirectCast(sender, ContextMenu).Closed, AddressOf RootButton_ContextMenu_Closed
        _isMenuOpen = False
    End Sub

    Protected Overrides Sub OnPropertyChanged(ByVal e As DependencyPropertyChangedEventArgs)
        MyBase.OnPropertyChanged(e)

        ' The old view model's handler goes first, whatever the new DataContext is.
        Dim oldViewModel As IComboButtonViewModel = TryCast(e.OldValue, IComboButtonViewModel)
        If e.Property Is DataContextProperty AndAlso oldViewModel IsNot Nothing AndAlso oldViewModel.Children IsNot Nothing Then
            RemoveHandler oldViewModel.Children.CollectionChanged, AddressOf ViewModel_Children_CollectionChanged
        End If

        ' Command-mode view models and those without children are left unsubscribed, so
        ' ToggleVisibleState never runs for them.
        If e.Property Is DataContextProperty AndAlso TypeOf DataContext Is IComboButtonViewModel AndAlso ViewModel.Mode <> IComboButtonViewModel.ComboButtonMode.Command AndAlso ViewModel.Children IsNot Nothing Then
            For Each item As IContextMenuItem In ViewModel.Children
                ' SetParent wires the descendants of each top-level item; the top-level items
                ' themselves keep whatever Parent they had.
                SetParent(item)
            Next

            ToggleVisibleState()
            ' Removing before adding on the new one keeps a repeated assignment from subscribing
            ' twice.
            RemoveHandler ViewModel.Children.CollectionChanged, AddressOf ViewModel_Children_CollectionChanged
            AddHandler ViewModel.Children.CollectionChanged, AddressOf ViewModel_Children_CollectionChanged
        End If
    End Sub

    Private Sub ViewModel_Children_CollectionChanged(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        ToggleVisibleState()
    End Sub

    Private Sub ComboButton_Loaded(ByVal sender As Object, ByVal e As EventArgs)
        RemoveHandler Me.Loaded, AddressOf ComboButton_Loaded
        ' The handler removes itself first, so registration happens once per instance even if the
        ' control is loaded again.
        WindowService.WindowService.RegisterCleanup(Of ComboButton)(Me)
    End Sub


    Private Sub SetParent(ByVal item As IContextMenuItem)
        For Each contextMenuItem As IContextMenuItem In item.Children
            SetParent(contextMenuItem)
            ' Recurses before assigning, so parents are filled bottom-up; each child ends up
            ' pointing at the item whose Children list holds it.
            contextMenuItem.Parent = item
        Next
    End Sub

    Private Sub InfectMenuItemsWithCommandParameter(ByVal collection As IEnumerable(Of IContextMenuItem))
        If ViewModel.CommandParameter IsNot Nothing Then
            For Each contextMenuItem As IContextMenuItem In collection
                If contextMenuItem.Children IsNot Nothing Then
                    InfectMenuItemsWithCommandParameter(contextMenuItem.Children)
                End If

                contextMenuItem.CommandParameter = ViewModel.CommandParameter
            Next
        End If
    End Sub

    Private Sub ToggleVisibleState()
        If ViewModel.Mode <> IComboButtonViewModel.ComboButtonMode.Menu Then Return

        If ViewModel.Children IsNot Nothing AndAlso ViewModel.Children.Count > 0 Then
            ' Clearing rather than setting hands IsEnabled and Visibility back to styles or
            ' bindings.
            RootButton.ClearValue(UIElement.IsEnabledProperty)
            RootButton.ClearValue(UIElement.VisibilityProperty)
            Return
        End If

        If ViewModel.VisibleStateWithNoChildren = IComboButtonViewModel.VisibleState.Disabled Then
            RootButton.SetValue(UIElement.IsEnabledProperty, False)
            Return
        End If

        ' While VisibilityLock is set the button stays visible even with no children.
        If Not RootButton.VisibilityLock Then
            RootButton.SetValue(UIElement.VisibilityProperty, Visibility.Collapsed)
        End If
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls


    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Me.ViewModel IsNot Nothing AndAlso Me.ViewModel.Children IsNot Nothing Then
                    RemoveHandler Me.ViewModel.Children.CollectionChanged, AddressOf ViewModel_Children_CollectionChanged
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region

#End Region

End Class


#Region "Enumerations"

Public NotInheritable Class Enums

    Private Sub New()
        'no instance.
    End Sub

    Public Enum DropdownPlacement
        BottomRight
        BottomLeft
    End Enum
End Class

#End Region

End Namespace
