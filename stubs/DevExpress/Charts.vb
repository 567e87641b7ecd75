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

    Public MustInherit Class Diagram
        Inherits FrameworkElement
    End Class

    <ContentProperty("Series")>
    Public Class SimpleDiagram2D
        Inherits Diagram

        Public ReadOnly Property Series As New List(Of Series)
    End Class

    Public MustInherit Class Series
        Inherits FrameworkElement
    End Class

    Public Class PieSeries2D
        Inherits Series
    End Class
End Namespace
