' Draws a vertical line over its templated parent by placing a VerticalLineAdorner on that
' parent's adorner layer. Loaded creates and adds the adorner from the current property values,
' Unloaded removes it, and property and visibility changes are forwarded to it while it exists.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Namespace Controls.GridControl.Controls
    Friend Class VerticalLine
        Inherits Control

        Private _layer As AdornerLayer
        Private _lineAdorner As VerticalLineAdorner

        ''' <summary>
        ''' Defaults of zero thickness and a transparent brush mean no visible line until both are
        ''' set.
        ''' </summary>
        Public Shared ReadOnly LineThicknessProperty As DependencyProperty = DependencyProperty.Register(NameOf(LineThickness), GetType(Double), GetType(VerticalLine), New PropertyMetadata(0R, AddressOf OnDependencyPropertyChanged))
        Public Shared ReadOnly LineColorProperty As DependencyProperty = DependencyProperty.Register(NameOf(LineColor), GetType(Brush), GetType(VerticalLine), New PropertyMetadata(Brushes.Transparent, AddressOf OnDependencyPropertyChanged))


        Public Property LineThickness As Double
            Get
                Return DirectCast(GetValue(LineThicknessProperty), Double)
            End Get
            Set(value As Double)
                SetValue(LineThicknessProperty, value)
            End Set
        End Property

        Public Property LineColor As Brush
            Get
                Return GetValue(LineColorProperty)
            End Get
            Set(value As Brush)
                SetValue(LineColorProperty, value)
            End Set
        End Property

        Private Shared Sub OnDependencyPropertyChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim lineControl = DirectCast(dp, VerticalLine)
            ' Before Loaded or after Unloaded there is no adorner; the values are read from the
            ' properties at the next Loaded.
            If lineControl._lineAdorner Is Nothing Then Return
            If e.Property Is LineThicknessProperty Then
                lineControl._lineAdorner.LineThickness = DirectCast(e.NewValue, Double)
            ElseIf e.Property Is LineColorProperty Then
                lineControl._lineAdorner.LineColor = e.NewValue
            End If
        End Sub


        Private Sub VerticalLine_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            ' A second Loaded without an Unloaded in between removes the old adorner first, so the
            ' layer holds only one line from this control.
            If _layer IsNot Nothing Then
                VerticalLine_Unloaded(Me, EventArgs.Empty)
            End If

            ' The adorner decorates the templated parent, not this control, so the line follows
            ' the parent's size.
            _layer = AdornerLayer.GetAdornerLayer(DirectCast(TemplatedParent, UIElement))
            ' Starts with the control's own visibility, since IsVisibleChanged may already have
            ' fired before Loaded; later changes come through IsVisibleChanged.
            _lineAdorner = New VerticalLineAdorner(TemplatedParent) With {.LineColor = LineColor, .LineThickness = LineThickness, .Visibility = If(IsVisible, Visibility.Visible, Visibility.Collapsed)}
            _layer.Add(_lineAdorner)
        End Sub

        Private Sub VerticalLine_Unloaded(sender As Object, e As EventArgs) Handles Me.Unloaded
            ' Guards against an Unloaded that arrives when no layer was found or Loaded never ran.
            If _layer IsNot Nothing Then
                _layer.Remove(_lineAdorner)
            End If

            _lineAdorner = Nothing
            _layer = Nothing

        End Sub

        Private Sub VerticalLine_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged

            ' Visibility changes before Loaded are picked up from IsVisible when the adorner is
            ' created.
            If _lineAdorner Is Nothing Then Return
            _lineAdorner.Visibility = If(IsVisible, Visibility.Visible, Visibility.Collapsed)
        End Sub


    End Class

End Namespace
