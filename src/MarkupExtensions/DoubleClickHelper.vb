Imports System.Windows
Imports System.Windows.Input

Namespace MarkupExtensions
    Public Class DoubleClickHelper : Inherits UIElement

        ''' <summary>
        ''' Plain storage with no change callback. Both properties default to Nothing.
        ''' </summary>
        Public Shared ReadOnly DoubleClickCommandProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("DoubleClickCommand",
                                                GetType(ICommand),
                                                GetType(DoubleClickHelper),
                                                New PropertyMetadata(Nothing))

        Public Shared ReadOnly DoubleClickCommandParameterProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("DoubleClickCommandParameter",
                                                GetType(Object),
                                                GetType(DoubleClickHelper),
                                                New PropertyMetadata(Nothing))

        ''' <summary>
        ''' A Nothing target throws ArgumentNullException in every accessor.
        ''' </summary>
        Public Shared Function GetDoubleClickCommand(ByVal dp As DependencyObject) As ICommand
            If dp Is Nothing Then
                Throw New ArgumentNullException("dp")
            End If

            Return CType(dp.GetValue(DoubleClickCommandProperty), ICommand)
        End Function

        Public Shared Function GetDoubleClickCommandParameterProperty(ByVal dp As DependencyObject) As Object
            If dp Is Nothing Then
                Throw New ArgumentNullException("dp")
            End If

            Return dp.GetValue(DoubleClickCommandParameterProperty)
        End Function

        Public Shared Sub SetDoubleClickCommand(ByVal dp As DependencyObject, ByVal value As ICommand)
            If dp Is Nothing Then
                Throw New ArgumentNullException("dp")
            End If

            dp.SetValue(DoubleClickCommandProperty, value)
        End Sub

        Public Shared Sub SetDoubleClickCommandParameter(ByVal dp As DependencyObject, ByVal value As Object)
            If dp Is Nothing Then
                Throw New ArgumentNullException("dp")
            End If

            dp.SetValue(DoubleClickCommandParameterProperty, value)
        End Sub

    End Class
End Namespace
