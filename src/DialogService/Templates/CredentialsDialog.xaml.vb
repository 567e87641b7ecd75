Imports System.Windows.Controls

Namespace DialogService.Templates

Partial Public Class CredentialsDialog
    Inherits UserControl


    ''' <summary>
    ''' Loads the dialog's XAML layout, so its named parts exist after this call.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' PasswordBox.Password cannot be bound, so both boxes are copied on each change. DataContext
    ''' must be a CredentialsDialogViewModel.
    ''' </summary>
    Private Sub PasswordBox_PasswordChanged(sender As Object, e As RoutedEventArgs)
        CType(Me.DataContext, Services.DialogServiceTemplates.CredentialsDialogViewModel).Password = PasswordBox.Password
    End Sub

    Private Sub PasswordConfirmBox_PasswordChanged(sender As Object, e As RoutedEventArgs)
        CType(Me.DataContext, Services.DialogServiceTemplates.CredentialsDialogViewModel).PasswordConfirm = PasswordConfirmBox.Password
    End Sub

End Class
End Namespace
