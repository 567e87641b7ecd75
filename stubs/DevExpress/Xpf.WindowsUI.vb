' Stand-in for DevExpress WPF Windows UI (DevExpress.Xpf.WindowsUI), which is not served: the
' message box and dialog window of that style, shown as the plain ones.
Imports System.Windows
Imports DevExpress.Xpf.Core

Namespace DevExpress.Xpf.WindowsUI
    Public NotInheritable Class WinUIMessageBox
        Private Sub New()
        End Sub

        Public Shared Function Show(owner As Window, messageBoxText As String, caption As String, button As MessageBoxButton) As MessageBoxResult
            Return DXMessageBox.Show(owner, messageBoxText, caption, button)
        End Function

        Public Shared Function Show(owner As Window, messageBoxText As String, caption As String, button As MessageBoxButton,
                                    icon As MessageBoxImage, defaultResult As MessageBoxResult) As MessageBoxResult
            Return DXMessageBox.Show(owner, messageBoxText, caption, button, icon, defaultResult)
        End Function
    End Class

    Public Class WinUIDialogWindow
        Inherits DXDialogWindow
    End Class
End Namespace
