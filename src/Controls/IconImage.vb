' An Image subclass that only stores two extra values, Color and Icon, as dependency properties.
' Nothing in the class reads them, so only templates, styles or bindings give them an effect.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls

Namespace Controls
    <Obsolete("IconImage has been replaced with IconService and the Icon MarkupExtension")>
    Public Class IconImage
        Inherits Image

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Registered with a default of Nothing and no change callback, so setting Color alone
        ''' changes nothing that is drawn.
        ''' </summary>
        Public Shared ReadOnly ColorProperty As DependencyProperty = DependencyProperty.Register("Color", GetType(SolidColorBrush), GetType(IconImage), New FrameworkPropertyMetadata(Nothing))
        Public Property Color() As SolidColorBrush
            Get
                Return DirectCast(Me.GetValue(ColorProperty), SolidColorBrush)
            End Get
            Set(value As SolidColorBrush)
                Me.SetValue(ColorProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Typed as Object, so any value is accepted without a type check.
        ''' </summary>
        Public Shared ReadOnly IconProperty As DependencyProperty = DependencyProperty.Register("Icon", GetType(Object), GetType(IconImage), New FrameworkPropertyMetadata(Nothing))
        Public Property Icon As Object
            Get
                Return GetValue(IconProperty)
            End Get
            Set(value As Object)
                SetValue(IconProperty, value)
            End Set
        End Property

    End Class

End Namespace
