' Overlays watermark content on an element as the adorner's single visual child, vertically
' centered and sized to the element. The overlay ignores hit tests so input reaches the element
' beneath, and its visibility is bound to the element's IsVisible.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Documents
Imports System.Windows.Media

Namespace MarkupExtensions
    Public Class WatermarkAdorner
        Inherits Adorner

        Private ReadOnly _contentPresenter As ContentPresenter

        Public Sub New(ByVal adornedElement As UIElement, ByVal watermark As Object)
            MyBase.New(adornedElement)

            IsHitTestVisible = False

            _contentPresenter = New ContentPresenter With {
						.Content = watermark,
						.VerticalAlignment = VerticalAlignment.Center
						}

            Dim binding = New Binding("IsVisible") With {
						.Source = adornedElement,
						.Converter = New BooleanToVisibilityConverter()
						}
            SetBinding(VisibilityProperty, binding)
        End Sub

        Protected Overrides ReadOnly Property VisualChildrenCount As Integer
            Get
                Return 1
            End Get
        End Property

        ''' <summary>
        ''' Assumes the adorned element is a Control; any other UIElement makes this cast throw
        ''' during measure.
        ''' </summary>
        Private ReadOnly Property Control As Control
            Get
                Return DirectCast(AdornedElement, Control)
            End Get
        End Property

        Protected Overrides Function GetVisualChild(ByVal index As Integer) As Visual
            Return _contentPresenter
        End Function

        Protected Overrides Function MeasureOverride(ByVal constraint As Size) As Size
            ' Measures against the control's rendered size rather than the given constraint, so
            ' the watermark covers exactly the control's area.
            _contentPresenter.Measure(Control.RenderSize)
            Return Control.RenderSize
        End Function

        Protected Overrides Function ArrangeOverride(ByVal finalSize As Size) As Size
            _contentPresenter.Arrange(New Rect(finalSize))
            Return finalSize
        End Function
    End Class
End Namespace
