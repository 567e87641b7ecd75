' Stand-in for DevExpress WPF charts (DevExpress.Xpf.Charts), which is not served: the line chart
' parts the data-collection graph names, kept plain.
Imports System.Windows
Imports System.Windows.Markup

Namespace DevExpress.Xpf.Charts
    <ContentProperty("Series")>
    Partial Public Class XYDiagram2D
        Inherits Diagram

        Public ReadOnly Property Series As New List(Of Series)
    End Class

    Partial Public Class Series
        Public Shared ReadOnly DataSourceProperty As DependencyProperty =
            DependencyProperty.Register("DataSource", GetType(Object), GetType(Series))
        Public Shared ReadOnly DisplayNameProperty As DependencyProperty =
            DependencyProperty.Register("DisplayName", GetType(String), GetType(Series))

        ''' <summary>
        ''' The items the series draws its points from.
        ''' </summary>
        Public Property DataSource As Object
            Get
                Return GetValue(DataSourceProperty)
            End Get
            Set(value As Object)
                SetValue(DataSourceProperty, value)
            End Set
        End Property

        Public Property DisplayName As String
            Get
                Return CStr(GetValue(DisplayNameProperty))
            End Get
            Set(value As String)
                SetValue(DisplayNameProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' The item property that gives a point's argument (its place on the X axis).
        ''' </summary>
        Public Property ArgumentDataMember As String

        ''' <summary>
        ''' The item property that gives a point's value.
        ''' </summary>
        Public Property ValueDataMember As String
    End Class

    Partial Public Class LineSeries2D
        Inherits Series
    End Class
End Namespace
