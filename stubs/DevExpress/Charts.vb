' Stand-in for DevExpress WPF charts (DevExpress.Xpf.Charts), which is not served: the chart types
' the library names, kept plain.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/charts", "DevExpress.Xpf.Charts")>

Namespace DevExpress.Xpf.Charts
    Public Class ChartControl
        Inherits Control

        Public Property Diagram As Diagram
    End Class

    <ContentProperty("Series")>
    Public MustInherit Class Diagram
        Inherits FrameworkElement

        Public ReadOnly Property Series As New List(Of Series)
    End Class

    Public Class SimpleDiagram2D
        Inherits Diagram
    End Class

    Public MustInherit Class Series
        Inherits FrameworkElement
    End Class

    Public Class PieSeries2D
        Inherits Series
    End Class
End Namespace

Namespace DevExpress.Xpf.Charts
    ''' <summary>
    ''' The data the series are drawn from, the hit test, and the cursor query: WPF's QueryCursor is
    ''' handed on as QueryChartCursor, and a cursor the handler sets is used.
    ''' </summary>
    Partial Public Class ChartControl
        Public Shared ReadOnly DataSourceProperty As DependencyProperty =
            DependencyProperty.Register("DataSource", GetType(Object), GetType(ChartControl))

        Public Property DataSource As Object
            Get
                Return GetValue(DataSourceProperty)
            End Get
            Set(value As Object)
                SetValue(DataSourceProperty, value)
            End Set
        End Property

        Public Event QueryChartCursor As EventHandler(Of QueryChartCursorEventArgs)

        ''' <summary>
        ''' The stand-in draws no series, so no point is ever hit.
        ''' </summary>
        Public Function CalcHitInfo(point As Point) As ChartHitInfo
            Return New ChartHitInfo()
        End Function

        Protected Overrides Sub OnQueryCursor(e As Input.QueryCursorEventArgs)
            MyBase.OnQueryCursor(e)
            Dim args As New QueryChartCursorEventArgs(e.GetPosition(Me))
            RaiseEvent QueryChartCursor(Me, args)
            If args.Cursor IsNot Nothing Then
                e.Cursor = args.Cursor
                e.Handled = True
            End If
        End Sub
    End Class

    ''' <summary>
    ''' The names of the data source members that give each point's argument and value.
    ''' </summary>
    Partial Public Class Series
        Public Property ArgumentDataMember As String
        Public Property ValueDataMember As String
    End Class

    Public Class ChartHitInfo
        Public Property SeriesPoint As SeriesPoint
    End Class

    Public Class SeriesPoint
        Public Property Argument As String
        Public Property Value As Double
    End Class

    Public Class QueryChartCursorEventArgs
        Inherits EventArgs

        Public Sub New(position As Point)
            Me.Position = position
        End Sub

        Public ReadOnly Property Position As Point
        Public Property Cursor As Input.Cursor
    End Class
End Namespace

Namespace DevExpress.Xpf.Charts
    Partial Public Class XYDiagram2D
        Inherits Diagram
    End Class

    Partial Public Class Series
        Public Shared ReadOnly DisplayNameProperty As DependencyProperty =
            DependencyProperty.Register("DisplayName", GetType(String), GetType(Series))

        Public Property DisplayName As String
            Get
                Return CStr(GetValue(DisplayNameProperty))
            End Get
            Set(value As String)
                SetValue(DisplayNameProperty, value)
            End Set
        End Property
    End Class

    Partial Public Class LineSeries2D
        Inherits Series
    End Class
End Namespace
