' Attached Boolean property that closes the window an element sits in. When the value changes, a
' callback looks up the nearest parent Window of the element and closes it, but only for a change
' to True. The Get and Set accessors let XAML or code attach and read the value.
Imports System.Windows

Namespace MarkupExtensions
    Public Class CloseSignal
        Inherits DependencyObject

        Public Sub New()
        End Sub

        Public Shared ReadOnly CloseSignalProperty As DependencyProperty =
      DependencyProperty.RegisterAttached("CloseSignal", GetType(Boolean), GetType(CloseSignal),
        New PropertyMetadata(False, AddressOf OnCloseSignalChanged))

        ''' <summary>
        ''' Runs on every change of the value. A change to False, or an element with no Window
        ''' ancestor, does nothing.
        ''' </summary>
        Private Shared Sub OnCloseSignalChanged(ByVal d As DependencyObject,
                                                ByVal e As DependencyPropertyChangedEventArgs)
            Dim parentWindow = IxbeDor.Classes.HelperFunctions.TryFindParent(Of Window)(d, True)

            If parentWindow IsNot Nothing AndAlso CBool(e.NewValue) Then
                parentWindow.Close()
            End If
        End Sub

        ''' <summary>
        ''' Both accessors reject a Nothing element with ArgumentNullException before calling
        ''' GetValue or SetValue.
        ''' </summary>
        Public Shared Function GetCloseSignal(ByVal dp As DependencyObject) As Boolean
            If dp Is Nothing Then
                Throw New ArgumentNullException("dp")
            End If

            Return CBool(dp.GetValue(CloseSignalProperty))
        End Function

        Public Shared Sub SetCloseSignal(ByVal dp As DependencyObject, ByVal value As Boolean)
            If dp Is Nothing Then
                Throw New ArgumentNullException("dp")
            End If

            dp.SetValue(CloseSignalProperty, value)
        End Sub
    End Class
End Namespace
