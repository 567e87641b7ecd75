' Provides a navigation tree, LTTreeNav, and its item container, LTTreeNavItem. An item runs its
' bound Command when it becomes selected and finds its depth by walking up the ItemsControl chain
' to the nearest LTTreeNav. A non-focusable item is selected on mouse press only if the tree's
' SelectionChangeValidator returns True, which lets the tree veto clicks on such items.
Imports System.Dynamic
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls
Imports IxbeDor.Classes
Imports IxbeDor.Classes.Extensions

Namespace Controls
    Public Class LTTreeNav
        Inherits TreeView

        Public Sub New()
            MyBase.New()
        End Sub
        
        Public Property SelectionChangeValidator As Func(Of Object, Boolean)
            Get
                Return GetValue(SelectionChangeValidatorProperty)
            End Get
            Set(value As Func(Of Object, Boolean))
                SetValue(SelectionChangeValidatorProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The default is Nothing, and with no validator ClickHandler never selects a non-focusable
        ''' item.
        ''' </summary>
        Public Shared Property SelectionChangeValidatorProperty As DependencyProperty = DependencyProperty.Register("SelectionChangeValidator", GetType(Func(Of Object, Boolean)), GetType(LTTreeNav), New PropertyMetadata(Nothing))


    End Class

    Public Class LTTreeNavItem
        Inherits TreeViewItem

        Public Sub New()
            MyBase.New
        End Sub
        ''' <summary>
        ''' Counts ItemsControl hops until it reaches an LTTreeNav or Nothing. A root item's owner
        ''' is the tree, so it gets 0. For a grandchild C under B under A, the walk goes B to A (1)
        ''' to the tree (2), so it gets 2. The exact type test means a subclass of LTTreeNav does
        ''' not stop the walk.
        ''' </summary>
        Public ReadOnly Property Depth As Integer
            Get
                Dim d As Integer = 0
                Dim p = ItemsControl.ItemsControlFromItemContainer(Me)
                Do While p IsNot Nothing AndAlso p.GetType IsNot GetType(LTTreeNav)
                    p = ItemsControl.ItemsControlFromItemContainer(p)
                    d += 1
                Loop
                Return d
            End Get
        End Property
        Public Shared ReadOnly CommandProperty As DependencyProperty = DependencyProperty.Register("Command", GetType(System.Windows.Input.ICommand), GetType(LTTreeNavItem), New PropertyMetadata(Nothing))
        Public Property Command As ICommand
            Get
                Return GetValue(CommandProperty)
            End Get
            Set(value As ICommand)
                SetValue(CommandProperty, value)
            End Set
        End Property

        Public Shared ReadOnly CommandParameterProperty As DependencyProperty = DependencyProperty.Register("CommandParameter", GetType(Object), GetType(LTTreeNavItem), New PropertyMetadata(Nothing))
        Public Property CommandParameter As Object
            Get
                Return GetValue(CommandParameterProperty)
            End Get
            Set(value As Object)
                SetValue(CommandParameterProperty, value)
            End Set
        End Property


        ''' <summary>
        ''' Nullable, with a default of Nothing, so "no count" differs from a count of 0.
        ''' </summary>
        Public Shared ReadOnly DataCountProperty As DependencyProperty = DependencyProperty.Register("DataCount", GetType(Integer?), GetType(LTTreeNavItem), New PropertyMetadata(Nothing))

        Public Property DataCount As Integer?
            Get
                Return GetValue(DataCountProperty)
            End Get
            Set(value As Integer?)
                SetValue(DataCountProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Selected bubbles up through the ancestor items. Marking it handled keeps each ancestor's
        ''' own handler from running its command too. Execute is called without checking CanExecute.
        ''' </summary>
        Private Sub SelectedHandler(sender As Object, e As RoutedEventArgs) Handles Me.Selected
            If Command IsNot Nothing Then
                Command.Execute(CommandParameter)
            End If
            e.Handled = True
        End Sub
        ''' <summary>
        ''' PreviewMouseDown tunnels before the item reacts and fires for any mouse button. The
        ''' validator is always called with Nothing, so it cannot tell which item was clicked.
        ''' </summary>
        Private Sub ClickHandler(sender As Object, e As MouseButtonEventArgs) Handles Me.PreviewMouseDown
            If Not Focusable Then
                Dim tree As LTTreeNav = GetParentTreeView()
                If tree IsNot Nothing AndAlso tree.SelectionChangeValidator IsNot Nothing AndAlso tree.SelectionChangeValidator(Nothing) Then
                    IsSelected = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Uses the same walk as Depth and returns Nothing when no LTTreeNav ancestor exists.
        ''' </summary>
        Private Function GetParentTreeView() As LTTreeNav
            Dim p = ItemsControl.ItemsControlFromItemContainer(Me)
            Do While p IsNot Nothing AndAlso p.GetType IsNot GetType(LTTreeNav)
                p = ItemsControl.ItemsControlFromItemContainer(p)
            Loop
            Return p
        End Function
    End Class
End Namespace
