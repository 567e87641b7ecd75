Imports System.Windows
Imports System.Windows.Controls

Namespace Controls
    Public Class HorizontalProgressFill
        Inherits UserControl

        ''' <summary>
        ''' Registers Percent as a Double defaulting to 0, and every change to it runs
        ''' OnPercentChanged, so the 0 to 100 clamp applies however the value is set.
        ''' </summary>
        Public Shared ReadOnly PercentProperty As DependencyProperty = DependencyProperty.Register("Percent", GetType(Double), GetType(HorizontalProgressFill), New PropertyMetadata(CDbl(0), AddressOf OnPercentChanged))

        Private Shared Sub OnPercentChanged(ByVal dp As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
            Dim hpf As HorizontalProgressFill

            hpf = DirectCast(dp, HorizontalProgressFill)

            ' Writing Percent here re-enters this callback once with the clamped value, which then
            ' passes unchanged. For example, 150 becomes 100 and -5 becomes 0.
            If hpf.Percent > 100.0 Then
                hpf.Percent = 100.0
            ElseIf hpf.Percent < 0.0 Then
                hpf.Percent = 0.0
            End If
        End Sub

        ''' <summary>
        ''' InitializeComponent loads the control's XAML-defined content and must run before that
        ''' content is used.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
        End Sub


        ''' <summary>
        ''' WPF bindings and styles call SetValue directly and skip this wrapper, which is why the
        ''' clamping lives in the change callback rather than in this setter.
        ''' </summary>
        Public Property Percent As Double
            Get
                Return CDbl(GetValue(PercentProperty))
            End Get
            Set(value As Double)
                SetValue(PercentProperty, value)
            End Set
        End Property
    End Class
End Namespace
