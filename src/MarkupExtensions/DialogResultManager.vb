' Defines an attached nullable Boolean. When its value changes on an element, the handler finds
' the enclosing Window and copies the new value into that window's DialogResult, so a binding or
' setter on any child element can set the dialog's result.
Imports System
Imports System.Windows
 
Namespace MarkupExtensions
 
Public Class DialogResultManager
    Inherits DependencyObject
 
    Public Shared ReadOnly DialogResultProperty As DependencyProperty = 
        DependencyProperty.RegisterAttached("DialogResult", GetType(Boolean?), GetType(DialogResultManager),
            New PropertyMetadata(Nothing, AddressOf OnDialogResultChanged))
 
    ''' <summary>
    ''' Runs only on a real change, so setting the same value twice does nothing. If no Window is
    ''' found, the value is stored but has no effect.
    ''' </summary>
    Private Shared Sub OnDialogResultChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        Dim w As Window = Classes.HelperFunctions.TryFindParent(Of Window)(d, True)
 
        If w IsNot Nothing Then
            w.DialogResult = DirectCast(e.NewValue, Boolean?)
        End If
    End Sub
 
    Public Shared Function GetDialogResult(ByVal dp As DependencyObject) As Boolean?
        If dp Is Nothing Then Throw New ArgumentNullException("dp")
        Return DirectCast(dp.GetValue(DialogResultProperty), Boolean?)
    End Function
 
    Public Shared Sub SetDialogResult(ByVal dp As DependencyObject, ByVal value As Object)
        If dp Is Nothing Then Throw New ArgumentNullException("dp")
        dp.SetValue(DialogResultProperty, value)
    End Sub
End Class
End Namespace
