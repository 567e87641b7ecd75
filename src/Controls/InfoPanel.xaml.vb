' A user control whose code-behind only declares four dependency properties for bindings: a toggle
' command, its parameter, an optional DataTemplate for extra content, and a Title/Text view model.
' The properties are registered without metadata, so each defaults to Nothing and no change
' callback runs.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input

Namespace Controls
    Public Class InfoPanel
        Inherits UserControl

        Public Shared ToggleCommandProperty As DependencyProperty = DependencyProperty.Register("ToggleCommand", GetType(ICommand), GetType(InfoPanel))
        Public Property ToggleCommand As ICommand
            Get
                Return GetValue(ToggleCommandProperty)
            End Get
            Set(ByVal value As ICommand)
                SetValue(ToggleCommandProperty, value)
            End Set
        End Property


        Public Shared ToggleCommandParameterProperty As DependencyProperty = DependencyProperty.Register("ToggleCommandParameter", GetType(Object), GetType(InfoPanel))
        Public Property ToggleCommandParameter As Object
            Get
                Return GetValue(ToggleCommandParameterProperty)
            End Get
            Set(ByVal value As Object)
                SetValue(ToggleCommandParameterProperty, value)
            End Set
        End Property


        Public Shared AdditionalContentProperty As DependencyProperty = DependencyProperty.Register("AdditionalContent", GetType(DataTemplate), GetType(InfoPanel))
        Public Property AdditionalContent As DataTemplate
            Get
                Return GetValue(AdditionalContentProperty)
            End Get
            Set(ByVal value As DataTemplate)
                SetValue(AdditionalContentProperty, value)
            End Set
        End Property


        Public Shared ViewModelProperty As DependencyProperty = DependencyProperty.Register("ViewModel", GetType(InfoPanelViewModel), GetType(InfoPanel))
        Public Property ViewModel As InfoPanelViewModel
            Get
                Return GetValue(ViewModelProperty)
            End Get
            Set(ByVal value As InfoPanelViewModel)
                SetValue(ViewModelProperty, value)
            End Set
        End Property

        Public Sub New()
            InitializeComponent()
        End Sub


    End Class

    ''' <summary>
    ''' A plain holder without change notification, so changing Title or Text after assignment does
    ''' not refresh bound elements; assign a new instance instead.
    ''' </summary>
    Public Class InfoPanelViewModel
        Public Property Title As String
        Public Property Text As String
    End Class

End Namespace
