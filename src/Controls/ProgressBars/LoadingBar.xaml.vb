' Exposes a Boolean Visible dependency property on a user control whose layout comes from its
' XAML; it is registered without metadata, so it defaults to False and has no change callback.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

Namespace Controls.ProgressBars
Public Class LoadingBar
    Inherits UserControl

    Public Shared ReadOnly VisibleProperty As DependencyProperty = DependencyProperty.Register("Visible", GetType(Boolean), GetType(LoadingBar))

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property Visible() As Boolean
        Get
            Return CBool(GetValue(VisibleProperty))
        End Get
        Set(ByVal value As Boolean)
            SetValue(VisibleProperty, value)
        End Set
    End Property

End Class
End Namespace
