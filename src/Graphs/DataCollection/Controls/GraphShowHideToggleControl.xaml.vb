Imports IxbeDor.Graphs.DataCollection.Views

Namespace Graphs.DataCollection.Controls
Partial Public Class GraphShowHideToggleControl
    Inherits UserControl

    ''' <summary>
    ''' Initializes a new instance of the <see cref="GraphShowHideToggleControl"/> class.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Color Dependency Property
    ''' </summary>
    Public Shared ReadOnly ColorProperty As DependencyProperty = DependencyProperty.Register("Color", GetType(SolidColorBrush), GetType(GraphShowHideToggleControl))

    ''' <summary>
    ''' Gets or sets the Color property.  This dependency property indicates the items associated output color.
    ''' </summary>
    Public Property Color As SolidColorBrush
        Get
            Return DirectCast(GetValue(ColorProperty), SolidColorBrush)
        End Get
        Set(value As SolidColorBrush)
            SetValue(ColorProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Shown Dependency Property
    ''' </summary>
    Public Shared ReadOnly ShownProperty As DependencyProperty = DependencyProperty.Register("Shown", GetType(Boolean), GetType(GraphShowHideToggleControl), New PropertyMetadata(New PropertyChangedCallback(AddressOf OnDependencyPropertyChanged)))

    ''' <summary>
    ''' Gets or sets the Shown property.  This dependency property indicates whether the associated graph view is shown.
    ''' </summary>
    Public Property Shown As Boolean
        Get
            Return CBool(GetValue(ShownProperty))
        End Get
        Set(value As Boolean)
            SetValue(ShownProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' View Dependency Property
    ''' </summary>
    Public Shared ReadOnly ViewProperty As DependencyProperty = DependencyProperty.Register("View", GetType(LineGraphControl), GetType(GraphShowHideToggleControl), New PropertyMetadata(New PropertyChangedCallback(AddressOf OnDependencyPropertyChanged)))

    ''' <summary>
    ''' Gets or sets the View property.  This dependency property indicates the graph view associated with this control.
    ''' </summary>
    Public Property View As LineGraphControl
        Get
            Return DirectCast(GetValue(ViewProperty), LineGraphControl)
        End Get
        Set(value As LineGraphControl)
            SetValue(ViewProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Handles changes to the DependencyProperty <see cref="ShownProperty"/> and <see cref="ViewProperty"/>.
    ''' </summary>
    ''' <param name="sender"><see cref="DependencyObject"/> that the property changed on.</param>
    ''' <param name="e"><see cref="DependencyPropertyChangedEventArgs"/> that contains the changed property data.</param>
    Private Shared Sub OnDependencyPropertyChanged(sender As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' Shared by Shown and View, so visibility is applied whichever of the two is set last.
        Dim toggle = TryCast(sender, GraphShowHideToggleControl)
        If toggle Is Nothing Then Return
        Dim view As LineGraphControl = toggle.View
        If view Is Nothing Then Return
        ' Collapsed rather than Hidden, so a hidden graph takes no layout space.
        view.Visibility = If(toggle.Shown, Visibility.Visible, Visibility.Collapsed)
    End Sub

End Class
End Namespace
