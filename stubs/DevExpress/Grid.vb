' Stand-in for DevExpress WPF grid (DevExpress.Xpf.Grid), which is not served: the grid types the
' library names, kept plain.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/grid", "DevExpress.Xpf.Grid")>

Namespace DevExpress.Xpf.Grid
    Public Class GridControl
        Inherits Control

        Public Property View As Object

        Public Event EndSorting As RoutedEventHandler
    End Class

    Public Class ColumnHeaderDockPanel
        Inherits DockPanel
    End Class
End Namespace
