' Adorner that draws one vertical line along the right edge of the adorned element, using the
' stored brush and pen thickness.
Imports System.Windows
Imports System.Windows.Documents

Namespace Controls.GridControl.Controls
    Friend Class VerticalLineAdorner
        Inherits Adorner

        Private _LineColor As System.Windows.Media.Brush

        Private _LineThickness As Double

        Public Sub New(adornedElement As UIElement)
            MyBase.New(adornedElement)

        End Sub

        ''' <summary>
        ''' Setting these redraws the line with the new values.
        ''' </summary>
        Public Property LineColor() As System.Windows.Media.Brush
            Get
                Return _LineColor
            End Get
            Set(ByVal value As System.Windows.Media.Brush)
                _LineColor = value
                InvalidateVisual()
            End Set
        End Property

        Public Property LineThickness() As Double
            Get
                Return _LineThickness
            End Get
            Set(ByVal value As Double)
                _LineThickness = value
                InvalidateVisual()
            End Set
        End Property

        ''' <summary>
        ''' Runs on each InvalidateVisual from the setters; an adorned element that is not a
        ''' FrameworkElement gets no line.
        ''' </summary>
        Protected Overrides Sub OnRender(ByVal drawingContext As System.Windows.Media.DrawingContext)
            Dim adorned = TryCast(AdornedElement, FrameworkElement)

            If adorned IsNot Nothing Then
                Dim pen = New System.Windows.Media.Pen(LineColor, LineThickness)
                ' For an element 200 wide and 30 high the line runs from (199, 0) to (199, 31),
                ' one pixel inside the right edge and one past the bottom.
                Dim p1 = New System.Windows.Point(adorned.ActualWidth - 1, 0)
                Dim p2 = New System.Windows.Point(adorned.ActualWidth - 1, adorned.ActualHeight + 1)
                drawingContext.DrawLine(pen, p1, p2)
            End If

        End Sub


    End Class
End Namespace
