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

End Class
End Namespace
