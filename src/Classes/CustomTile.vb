' A content control with two data-template slots, one for a minimized and one for a maximized
' state. Nothing in this class applies either template to its content; it only stores them as
' dependency properties so styles and bindings can set and read them.
Imports System.Windows
Imports System.Windows.Controls

Namespace Classes
    Public Class CustomTile
        Inherits ContentControl

        ''' <summary>
        ''' Registered without metadata, so both templates are Nothing until set and a change runs
        ''' no callback.
        ''' </summary>
        Public Shared ReadOnly MinimizedContentTemplateProperty As DependencyProperty =
            DependencyProperty.Register("MinimizedContentTemplate", GetType(DataTemplate), GetType(CustomTile))

        Public Shared ReadOnly MaximizedContentTemplateProperty As DependencyProperty =
            DependencyProperty.Register("MaximizedContentTemplate", GetType(DataTemplate), GetType(CustomTile))

        ''' <summary>
        ''' These wrappers only forward to GetValue and SetValue; bindings and styles set the
        ''' dependency property directly without passing through them.
        ''' </summary>
        Public Property MinimizedContentTemplate As DataTemplate
            Get
                Return GetValue(MinimizedContentTemplateProperty)
            End Get
            Set(value As DataTemplate)
                SetValue(MinimizedContentTemplateProperty, value)
            End Set
        End Property

        Public Property MaximizedContentTemplate As DataTemplate
            Get
                Return GetValue(MaximizedContentTemplateProperty)
            End Get
            Set(value As DataTemplate)
                SetValue(MaximizedContentTemplateProperty, value)
            End Set
        End Property

        Public Sub New()
        End Sub

    End Class
End Namespace
