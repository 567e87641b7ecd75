' Defines a loading indicator control with Visible and Message dependency properties and places
' its elements on a circle. HandleLoaded computes the start angle and the step, and SetPosition
' turns each index into Canvas coordinates.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports System.Windows.Shapes

Namespace Controls.ProgressBars
Public Class LoadingCircle
    Inherits UserControl

    Public Shared VisibleProperty As DependencyProperty = DependencyProperty.Register("Visible", _
                                                                                      GetType(Boolean), _
                                                                                      GetType(LoadingCircle), _
                                                                                      New PropertyMetadata( _
                                                                                            False, _
                                                                                            AddressOf OnVisibleChanged))

    ''' <summary>
    ''' Holds the text Loading Text until a value is set.
    ''' </summary>
    Public Shared MessageProperty As DependencyProperty = DependencyProperty.Register("Message", _
                                                                                      GetType(String), _
                                                                                      GetType(LoadingCircle), _
                                                                                      New PropertyMetadata( _
                                                                                            "Loading Text", _
                                                                                            AddressOf OnMessageChanged))

    Private Shared Sub OnVisibleChanged(ByVal d As DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
    End Sub

    Private Shared Sub OnMessageChanged(ByVal d As DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
    End Sub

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

    Public Property Message() As String
        Get
            Return CStr(GetValue(MessageProperty))
        End Get
        Set(ByVal value As String)
            SetValue(MessageProperty, value)
        End Set
    End Property

    Private Sub HandleLoaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        ' Angles are in radians: offset is 180 degrees (π) and each step is 36 degrees, so ten
        ' steps make a full turn. Indexes 0 to 8 fill nine of those ten slots, leaving one gap.
        Dim offset As Double = 180.0 / 180.0 * Math.PI
        Dim stepAmount = 36.0 / 180.0 * Math.PI
        SetPosition(C0, offset, 0.0, stepAmount)
        SetPosition(C1, offset, 1.0, stepAmount)
        SetPosition(C2, offset, 2.0, stepAmount)
        SetPosition(C3, offset, 3.0, stepAmount)
        SetPosition(C4, offset, 4.0, stepAmount)
        SetPosition(C5, offset, 5.0, stepAmount)
        SetPosition(C6, offset, 6.0, stepAmount)
        SetPosition(C7, offset, 7.0, stepAmount)
        SetPosition(C8, offset, 8.0, stepAmount)
    End Sub

    ''' <summary>
    ''' Places one element on a circle of radius 30 centred at (30, 30) in Canvas coordinates, so
    ''' Left and Top stay between 0 and 60. Example: index 0 gives angle π, with sin 0 and cos -1,
    ''' so Left 30 and Top 0, the top centre. Index 1 (216 degrees) gives Left about 12.4 and Top
    ''' about 5.7, moving toward the left.
    ''' </summary>
    Private Sub SetPosition(ByVal circle As Ellipse, ByVal offset As Double, ByVal posOffSet As Double, ByVal stepAmount As Double)
        Dim left As Double = 30 + Math.Sin(offset + posOffSet * stepAmount) * 30
        Dim top As Double = 30 + Math.Cos(offset + posOffSet * stepAmount) * 30
        ' Canvas.Left and Canvas.Top only take effect when the element's parent is a Canvas.
        circle.SetValue(Canvas.LeftProperty, left)
        circle.SetValue(Canvas.TopProperty, top)
    End Sub

End Class

End Namespace
