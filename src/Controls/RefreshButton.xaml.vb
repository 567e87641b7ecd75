' Extends Button with three dependency properties, an icon brush, icon content and a refreshing
' flag, each read and written through GetValue and SetValue with no change callback.
Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

Namespace Controls
Public Partial Class RefreshButtonControl
    Inherits Button

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The metadata gives no default value, so the registered default is the type's default:
    ''' Nothing for the brush and icon, False for IsRefreshing.
    ''' </summary>
    Public Shared ReadOnly RefreshIconColorProperty As DependencyProperty = DependencyProperty.Register("RefreshIconColor", GetType(Media.SolidColorBrush), GetType(RefreshButtonControl), New FrameworkPropertyMetadata(CType(Nothing, PropertyChangedCallback)))
    Public Property RefreshIconColor() As Media.SolidColorBrush
        Get
            Return CType(Me.GetValue(RefreshButtonControl.RefreshIconColorProperty), Media.SolidColorBrush)
        End Get
        Set(value As Media.SolidColorBrush)
            Me.SetValue(RefreshButtonControl.RefreshIconColorProperty, value)
        End Set
    End Property

    Public Shared ReadOnly RefreshIconProperty As DependencyProperty = DependencyProperty.Register("RefreshIcon", GetType(Object), GetType(RefreshButtonControl), New FrameworkPropertyMetadata(CType(Nothing, PropertyChangedCallback)))
    Public Property RefreshIcon() As Object
        Get
            Return Me.GetValue(RefreshButtonControl.RefreshIconProperty)
        End Get
        Set(value As Object)
            Me.SetValue(RefreshButtonControl.RefreshIconProperty, value)
        End Set
    End Property

    Public Shared ReadOnly IsRefreshingProperty As DependencyProperty = DependencyProperty.Register("IsRefreshing", GetType(Boolean), GetType(RefreshButtonControl), New FrameworkPropertyMetadata(CType(Nothing, PropertyChangedCallback)))
    ''' <summary>
    ''' Changing IsRefreshing runs no code here; anything that reacts to it has to watch the
    ''' property itself.
    ''' </summary>
    Public Property IsRefreshing() As Boolean
        Get
            Return CBool(Me.GetValue(RefreshButtonControl.IsRefreshingProperty))
        End Get
        Set(value As Boolean)
            Me.SetValue(RefreshButtonControl.IsRefreshingProperty, value)
        End Set
    End Property
End Class
End Namespace
