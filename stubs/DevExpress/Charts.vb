' Stand-in for DevExpress WPF charts (DevExpress.Xpf.Charts), which is not served: the chart types
' the library names, kept plain.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/charts", "DevExpress.Xpf.Charts")>

Namespace DevExpress.Xpf.Charts
    ''' <summary>
    ''' The data the series are drawn from, the hit test, and the cursor query.
    ''' </summary>
    Public Class ChartControl
        Inherits Control

        Public Shared ReadOnly DataSourceProperty As DependencyProperty =
            DependencyProperty.Register("DataSource", GetType(Object), GetType(ChartControl))

        Public Property Diagram As Diagram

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
    End Class

    <ContentProperty("Series")>
    Public MustInherit Class Diagram
        Inherits FrameworkElement

        Public ReadOnly Property Series As New List(Of Series)
    End Class

    Public Class SimpleDiagram2D
        Inherits Diagram
    End Class

    Public Class XYDiagram2D
        Inherits Diagram
    End Class

    ''' <summary>
    ''' The names of the members of the chart's data items that give each point's argument and
    ''' value.
    ''' </summary>
    Public MustInherit Class Series
        Inherits FrameworkElement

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

        Public Property ArgumentDataMember As String
        Public Property ValueDataMember As String
    End Class

    Public Class PieSeries2D
        Inherits Series
    End Class

    Public Class LineSeries2D
        Inherits Series
    End Class

    Public Class ChartHitInfo
        Public Property SeriesPoint As SeriesPoint
    End Class

    Public Class SeriesPoint
        Public Property Argument As String
    End Class

    Public Class QueryChartCursorEventArgs
        Inherits EventArgs
    End Class
End Namespace
