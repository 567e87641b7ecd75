Imports System.Windows
Imports System.Windows.Controls
Namespace Controls.PasswordBox
Partial Public Class PasswordBoxControl : Inherits UserControl

    ''' <summary>
    ''' Text follows what the user types into the inner box; it is never pushed back into that box.
    ''' </summary>
    Public Shared ReadOnly TextProperty As DependencyProperty =
        DependencyProperty.Register("Text", GetType(String), GetType(PasswordBoxControl))

    Public Property Text() As String
        Get
            Return DirectCast(GetValue(TextProperty), String)
        End Get
        Set(value As String)
            SetValue(TextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Setting Password fills the inner box, which raises PasswordChanged and so also updates Text.
    ''' </summary>
    Public Shared ReadOnly PasswordProperty As DependencyProperty =
       DependencyProperty.Register("Password", GetType(String), GetType(PasswordBoxControl),
                                New PropertyMetadata(AddressOf OnPasswordChanged))

    ''' <summary>
    ''' Writes Text rather than Password, so typing never feeds back into OnPasswordChanged.
    ''' </summary>
    Private Sub PasswordBox_PasswordChanged(sender As Object, e As RoutedEventArgs)
        Text = PasswordBox.Password
    End Sub

    Private Shared Sub OnPasswordChanged(dp As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim p = DirectCast(dp, PasswordBoxControl)
            ' Only string values that the inner box does not already hold reach it, so a value typed
            ' there and coming back leaves the caret where it is; a Nothing value leaves its content
            ' as it is.
            If TypeOf e.NewValue Is String AndAlso p.PasswordBox.Password <> DirectCast(e.NewValue, String) Then
                p.PasswordBox.Password = DirectCast(e.NewValue, String)
            End If
    End Sub

    Public Property Password() As String
        Get
            Return DirectCast(GetValue(PasswordProperty), String)
        End Get
        Set(value As String)
            SetValue(PasswordProperty, value)
        End Set
    End Property
End Class
End Namespace
