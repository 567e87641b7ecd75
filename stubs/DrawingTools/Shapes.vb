' Stand-in for the shapes of the XAML namespace
' http://schemas.microsoft.com/winfx/2006/xaml/presentation/drawingtools, which no served package
' holds: plain shapes that draw a square and a right triangle.
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.Windows.Shapes

<Assembly: XmlnsDefinition("http://schemas.microsoft.com/winfx/2006/xaml/presentation/drawingtools", "DrawingTools")>

Namespace DrawingTools
    Public Class Square
        Inherits Shape

        Protected Overrides ReadOnly Property DefiningGeometry As Geometry
            Get
                Dim side = Math.Min(ActualWidth, ActualHeight)
                Return New RectangleGeometry(New Rect(0, 0, side, side))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The right angle is at the bottom left.
    ''' </summary>
    Public Class RightTriangle
        Inherits Shape

        Protected Overrides ReadOnly Property DefiningGeometry As Geometry
            Get
                Dim figure As New PathFigure(New Point(0, 0), {New LineSegment(New Point(0, ActualHeight), True), New LineSegment(New Point(ActualWidth, ActualHeight), True)}, True)
                Return New PathGeometry({figure})
            End Get
        End Property
    End Class
End Namespace
