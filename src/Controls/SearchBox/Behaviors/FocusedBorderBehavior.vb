Imports System.Windows
Imports System.Windows.Interactivity
Imports System.Windows.Controls

Namespace Controls.SearchBox.Behaviors

    ''' <summary>
    ''' Removes the darker blue border around the <see cref="SearchBox"/>'s TextBox when focused.
    ''' </summary>
    Public Class FocusedBorderBehavior
        Inherits Behavior(Of TextBox)

#Region "DependencyProperties"

        ''' <summary>The <see cref="DependencyProperty"/> for the focused border brush.</summary>
        Public Shared ReadOnly FocusedBrushProperty As DependencyProperty = DependencyProperty.Register("FocusedBrush", GetType(System.Windows.Media.SolidColorBrush), GetType(FocusedBorderBehavior))

        ''' <summary>The <see cref="DependencyProperty"/> for the normal brush.</summary>
        Public Shared ReadOnly NormalBrushProperty As DependencyProperty = DependencyProperty.Register("NormalBrush", GetType(System.Windows.Media.SolidColorBrush), GetType(FocusedBorderBehavior))

#End Region

        ''' <summary>
        ''' Initializes a new instance of the <see cref="FocusedBorderBehavior" /> class.
        ''' </summary>
        Public Sub New()
        End Sub

#Region "Properties"

        ''' <summary>
        ''' Gets or sets the focused border brush.
        ''' </summary>
        ''' <value>The focused border brush.</value>
        Public Property FocusedBrush() As System.Windows.Media.SolidColorBrush
            Get
                Return DirectCast(GetValue(FocusedBrushProperty), System.Windows.Media.SolidColorBrush)
            End Get
            Set(ByVal value As System.Windows.Media.SolidColorBrush)
                SetValue(FocusedBrushProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the unfocused border brush.
        ''' </summary>
        ''' <value>The normal brush.</value>
        Public Property NormalBrush() As System.Windows.Media.SolidColorBrush
            Get
                Return DirectCast(GetValue(NormalBrushProperty), System.Windows.Media.SolidColorBrush)
            End Get
            Set(ByVal value As System.Windows.Media.SolidColorBrush)
                SetValue(NormalBrushProperty, value)
            End Set
        End Property

#End Region

#Region "Private methods"

        ''' <summary>
        ''' Attaches to the events.
        ''' </summary>
        Protected Overrides Sub OnAttached()
            ' All four handlers go onto the TextBox itself. TextBox_Unloaded takes three of them off
            ' again, and TextBox_Loaded puts those back when the TextBox is loaded again.
            MyBase.OnAttached()

            AddHandler AssociatedObject.Unloaded, AddressOf TextBox_Unloaded
            AddHandler AssociatedObject.GotFocus, AddressOf TextBox_GotFocus
            AddHandler AssociatedObject.LostFocus, AddressOf TextBox_LostFocus
            AddHandler AssociatedObject.Loaded, AddressOf TextBox_Loaded
        End Sub

        ''' <summary>
        ''' Handles the Loaded event of the TextBox.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        Private Sub TextBox_Loaded(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' Sets the starting border before any focus change. If NormalBrush was never set, its
            ' default is Nothing and the border brush becomes Nothing.
            AssociatedObject.BorderBrush = NormalBrush
            ' Removing before adding keeps one of each whether or not an Unloaded came first.
            RemoveHandler AssociatedObject.Unloaded, AddressOf TextBox_Unloaded
            RemoveHandler AssociatedObject.GotFocus, AddressOf TextBox_GotFocus
            RemoveHandler AssociatedObject.LostFocus, AddressOf TextBox_LostFocus
            AddHandler AssociatedObject.Unloaded, AddressOf TextBox_Unloaded
            AddHandler AssociatedObject.GotFocus, AddressOf TextBox_GotFocus
            AddHandler AssociatedObject.LostFocus, AddressOf TextBox_LostFocus
        End Sub

        ''' <summary>
        ''' Handles the GotFocus event of the TextBox.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        Private Sub TextBox_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' Like the other handlers, this assigns the brush directly. An unset FocusedBrush
            ' therefore gives a Nothing border.
            AssociatedObject.BorderBrush = FocusedBrush
        End Sub

        ''' <summary>
        ''' Handles the LostFocus event of the TextBox.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        Private Sub TextBox_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
            AssociatedObject.BorderBrush = NormalBrush
        End Sub

        ''' <summary>
        ''' Handles the Unloaded event of the TextBox.
        ''' </summary>
        ''' <param name="sender">The source of the event.</param>
        ''' <param name="e">The <see cref="EventArgs" /> instance containing the event data.</param>
        Private Sub TextBox_Unloaded(ByVal sender As Object, ByVal e As EventArgs)
            ' Loaded stays attached, so a TextBox that is loaded again (a tab switch, a new
            ' template) gets the other three handlers back.
            RemoveHandler AssociatedObject.Unloaded, AddressOf TextBox_Unloaded
            RemoveHandler AssociatedObject.GotFocus, AddressOf TextBox_GotFocus
            RemoveHandler AssociatedObject.LostFocus, AddressOf TextBox_LostFocus
        End Sub

#End Region

    End Class

End Namespace
