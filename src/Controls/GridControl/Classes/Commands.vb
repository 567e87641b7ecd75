' Holds one shared command that runs CloseColumnChooserAction; the private constructor prevents
' instances, so the class is used only through its shared property.
Imports System.Windows.Input

Namespace Controls.GridControl.Classes
Partial Friend NotInheritable Class Commands

    Private Sub New()
    End Sub

    Private Shared _closeColumnChooserCommand As ICommand = New RelayCommand(AddressOf CloseColumnChooserAction, Nothing, Nothing, False, Nothing)

    Public Shared ReadOnly Property CloseColumnChooserCommand As ICommand
        Get
            Return _closeColumnChooserCommand
        End Get
    End Property

End Class
End Namespace
