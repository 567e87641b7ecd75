' A user control that toggles a context menu on left click. Each open builds a new ContextMenu
' from the sanitized view model children, placed below the button. _isMenuOpen and _openMenu track
' the open menu until the Closed handler clears them. Before opening, the view model's
' CommandParameter is copied down the item tree. Parent links on items are rebuilt whenever the
' DataContext or its children collection changes, and a click on a menu item applies the parent's
' single or multiple selection mode. Dispose detaches the collection handler.
Imports System.Collections.Specialized
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports IxbeDor.Classes
Imports IxbeDor.Controls.Buttons.MenuIconButton.Interfaces
Imports IxbeDor.Interfaces
Imports IxbeDor.Services.WindowService
Imports IxbeDor.Controls.Buttons.MenuIconButton.Classes

Namespace Controls.Buttons.MenuIconButton
''' <summary>
''' The private constructor keeps this type a holder for the enum only.
''' </summary>
Public NotInheritable Class Enums
    Private Sub New()
    End Sub

    Public Enum DropdownPlacement
        BottomRight
        BottomLeft
    End Enum
End Class

<System.Windows.Markup.ContentProperty("CustomContent")>
Public Class MenuIconButton
    Implements IDisposable

    Public Sub New()

        InitializeComponent()
    End Sub

    Public Property CustomContent As FrameworkElement
    ''' <summary>
    ''' Defaults to BottomLeft, the first enum value.
    ''' </summary>
    Public Property DropdownPlacement As Enums.DropdownPlacement
    ''' <summary>
    ''' Only added in the BottomRight case; BottomLeft ignores it.
    ''' </summary>
    Public Property DropdownHorizontalOffset As Double

    Private _isMenuOpen As Boolean
    Private _openMenu As ContextMenu

    Private ReadOnly Property ViewModel As IMenuIconButtonViewModel
        Get
            Return TryCast(Me.DataContext, IMenuIconButtonViewModel)
        End Get
    End Property

    ''' <summary>
    ''' Works as a toggle: a click while the menu is open only closes it and does not reopen it.
    ''' </summary>
    Private Sub UserControl_MouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        If _isMenuOpen Then
            _openMenu.IsOpen = False
            _openMenu = Nothing
            _isMenuOpen = False
            e.Handled = True
            Return
        End If

        ' Items keep their old parameter when the view model's CommandParameter is Nothing,
        ' because Nothing is never pushed down.
        If ViewModel.CommandParameter IsNot Nothing Then
            For Each child As IContextMenuItem In ViewModel.Children
                Infect(child)
            Next
        End If

        ' Relative placement measures offsets from the button's top-left corner, so a vertical
        ' offset of Height puts the menu's top at the button's bottom.
        Dim newMenu As New ContextMenu() With {
            .ItemsSource = ContextMenuHelper.Sanitize(ViewModel.Children),
            .PlacementTarget = Me,
            .Placement = System.Windows.Controls.Primitives.PlacementMode.Relative,
            .HorizontalOffset = 0,
            .VerticalOffset = Me.Height
        }

        If DropdownPlacement = Enums.DropdownPlacement.BottomRight Then
            ' Right-aligns the menu: with a minimum width of 200, ActualWidth 40 and offset 0, the
            ' offset is -160, so a menu at that width ends at the button's right edge.
            newMenu.HorizontalOffset = -UIConstant_ContextMenuMinWidth + Me.ActualWidth + DropdownHorizontalOffset
        End If

        ' Closing by any means, a chosen item or a click elsewhere included, clears the state.
        AddHandler newMenu.Closed, AddressOf Menu_Closed
        newMenu.IsOpen = True

        _isMenuOpen = True
        _openMenu = newMenu
        e.Handled = True

    End Sub


    ''' <summary>
    ''' The handler removes itself, so each discarded menu calls back at most once.
    ''' </summary>
    Private Sub Menu_Closed(sender As Object, e As RoutedEventArgs)
        RemoveHandler DirectCast(sender, ContextMenu).Closed, AddressOf Menu_Closed
        _openMenu = Nothing
        _isMenuOpen = False
    End Sub

    ''' <summary>
    ''' Preview events tunnel from outer to inner MenuItems, so the sender check lets only the
    ''' MenuItem nearest the clicked element act.
    ''' </summary>
    Private Sub MenuItem_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)
        Dim responsibleMenuItem As MenuItem = HelperFunctions.TryFindParent(Of MenuItem)(DirectCast(e.OriginalSource, DependencyObject), True)
        If sender Is responsibleMenuItem Then
            Dim responsibleMenuItemDataContext As IContextMenuItem = DirectCast(DirectCast(sender, MenuItem).DataContext, IContextMenuItem)
            ' Marking the click handled keeps headers, separators and items that own a submenu
            ' from being processed as a chosen item, so the menu stays open and nothing is
            ' selected.
            If TypeOf responsibleMenuItemDataContext Is IContextMenuHeader OrElse TypeOf responsibleMenuItemDataContext Is IContextMenuSeparator OrElse responsibleMenuItemDataContext.Children.Count > 0 Then
                e.Handled = True
                Return
            End If
            Dim parent As IContextMenuItem = responsibleMenuItemDataContext.Parent
            ' Top-level items get no Parent from SetParent, so selection modes apply only to items
            ' below the first level.
            If parent IsNot Nothing AndAlso parent.SelectionMode <> IContextMenuItem.SubItemSelectionMode.None Then
                ' Multiple mode flips the item's own state. Single mode selects the item and
                ' clears the first other selected sibling it finds, then stops looking.
                If parent.SelectionMode = IContextMenuItem.SubItemSelectionMode.Multiple Then
                    responsibleMenuItemDataContext.IsSelected = Not responsibleMenuItemDataContext.IsSelected
                Else
                    responsibleMenuItemDataContext.IsSelected = True
                    For Each selectedItem As IContextMenuItem In parent.Children
                        If selectedItem IsNot responsibleMenuItemDataContext AndAlso selectedItem.IsSelected Then
                            selectedItem.IsSelected = False
                            Return
                        End If
                    Next
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' On each DataContext change, the collection handler leaves the old view model, whatever the
    ''' new DataContext is; Parent links are rebuilt and the handler is added on a new view model.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(e As DependencyPropertyChangedEventArgs)
        ' The base runs first, so any DataContext change is already in place when ViewModel is
        ' read below.
        MyBase.OnPropertyChanged(e)
        If e.Property IsNot FrameworkElement.DataContextProperty Then
            Return
        End If
        Dim oldViewModel As IMenuIconButtonViewModel = TryCast(e.OldValue, IMenuIconButtonViewModel)
        If oldViewModel IsNot Nothing AndAlso oldViewModel.Children IsNot Nothing Then
            RemoveHandler oldViewModel.Children.CollectionChanged, AddressOf ViewModel_Children_CollectionChanged
        End If
        ' Removing before adding leaves exactly one subscription, even when the new view model
        ' shares a collection that is already hooked.
        If Not ViewModel Is Nothing Then
            For Each child As IContextMenuItem In ViewModel.Children
                SetParent(child)
            Next
            RemoveHandler ViewModel.Children.CollectionChanged, AddressOf ViewModel_Children_CollectionChanged
            AddHandler ViewModel.Children.CollectionChanged, AddressOf ViewModel_Children_CollectionChanged
        End If
    End Sub

    ''' <summary>
    ''' Any change, whatever its action, relinks the whole tree of the current view model rather
    ''' than only the changed items.
    ''' </summary>
    Private Sub ViewModel_Children_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
        For Each child As IContextMenuItem In ViewModel.Children
            SetParent(child)
        Next
    End Sub

    ''' <summary>
    ''' Loaded is raised again each time the control re-enters a visual tree, so this registration
    ''' can repeat.
    ''' </summary>
    Private Sub MenuIconButton_Loaded(sender As Object, e As EventArgs) Handles Me.Loaded
        WindowService.RegisterCleanup(Me)
    End Sub

    ''' <summary>
    ''' Links descendants depth-first: each item becomes the Parent of its direct children, and an
    ''' item with Children of Nothing ends that branch.
    ''' </summary>
    Private Sub SetParent(item As IContextMenuItem)
        If item.Children Is Nothing Then
            Return
        End If

        For Each child As IContextMenuItem In item.Children
            SetParent(child)
            child.Parent = item
        Next
    End Sub

    ''' <summary>
    ''' Copies the view model's CommandParameter into every item of the tree after its subtree is
    ''' done; Nothing items and Nothing child lists are skipped.
    ''' </summary>
    Private Sub Infect(item As IContextMenuItem)
        If item Is Nothing Then
            Return
        End If

        ' Update all children
        If item.Children IsNot Nothing Then
            For Each child As IContextMenuItem In item.Children
                Infect(child)
            Next
        End If

        item.CommandParameter = ViewModel.CommandParameter
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the first call detaches anything; later calls have no effect.
        If Not Me.disposedValue Then
            If disposing Then
                ' OnPropertyChanged keeps the handler on the current DataContext's view model, so
                ' that is the one to detach here.
                If ViewModel IsNot Nothing AndAlso ViewModel.Children IsNot Nothing Then
                    RemoveHandler ViewModel.Children.CollectionChanged, AddressOf ViewModel_Children_CollectionChanged
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

#End Region
End Class
End Namespace
