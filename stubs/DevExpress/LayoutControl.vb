' Stand-in for DevExpress WPF (DevExpress.Xpf.LayoutControl), which is not served: the layout types
' the library names, laid out by plain WPF panels.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/layoutcontrol", "DevExpress.Xpf.LayoutControl")>

Namespace DevExpress.Xpf.LayoutControl
    ''' <summary>
    ''' Tiles flow one after another and wrap, as in a WrapPanel.
    ''' </summary>
    Public Class TileLayoutControl
        Inherits WrapPanel
    End Class

    Public Class GroupBox
        Inherits HeaderedContentControl
    End Class
End Namespace
