' Three controls marked Obsolete, so using them raises a compiler warning. They are a TabControl
' with HeaderBackground and HeaderItems dependency properties, a TabItem subclass that adds
' nothing, and an Image subclass with a plain Color property. None of the classes reads its own
' properties, so only templates or bindings use them.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Controls


Namespace Controls

    <Obsolete>
    Public Class LTTabControl
        Inherits System.Windows.Controls.TabControl


        Public Sub New()
            MyBase.New()
        End Sub

#Region "Header Background"
        ''' <summary>
        ''' PropertyMetadata() with no arguments gives a default of Nothing.
        ''' </summary>
        Public Shared ReadOnly HeaderBackgroundProperty As DependencyProperty = DependencyProperty.Register("HeaderBackground", GetType(SolidColorBrush), GetType(LTTabControl), New PropertyMetadata())
        Public Property HeaderBackground As SolidColorBrush
            Get
                Return DirectCast(GetValue(HeaderBackgroundProperty), SolidColorBrush)
            End Get
            Set(value As SolidColorBrush)
                SetValue(HeaderBackgroundProperty, value)
            End Set
        End Property
#End Region

#Region "Header Items Object"
        ''' <summary>
        ''' Typed as Object, so any value, such as a collection or a single element, is accepted.
        ''' </summary>
        Public Shared ReadOnly HeaderItemsProperty As DependencyProperty = DependencyProperty.Register("HeaderItems", GetType(Object), GetType(LTTabControl), New PropertyMetadata())
        Public Property HeaderItems() As Object
            Get
                Return GetValue(HeaderItemsProperty)
            End Get
            Set(value As Object)
                SetValue(HeaderItemsProperty, value)
            End Set
        End Property
#End Region
    End Class
    <Obsolete>
    Public Class LTTabItem
        Inherits TabItem

        Public Sub New()
            MyBase.New()
        End Sub

    End Class


    <Obsolete>
    Public Class CustomImage
        Inherits Image

        ''' <summary>
        ''' This is a plain field rather than a dependency property, so Color cannot be a binding or
        ''' style-setter target and raises no change notification.
        ''' </summary>
        Private _Color As SolidColorBrush
        Public Property Color As SolidColorBrush
            Get
                Return _Color
            End Get
            Set(value As SolidColorBrush)
                _Color = value
            End Set
        End Property
        Public Sub New()
            MyBase.New()
        End Sub
    End Class
End Namespace
