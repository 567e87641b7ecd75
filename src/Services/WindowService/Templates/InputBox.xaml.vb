' Code-behind for the input box content. When it loads, it focuses the editor that matches the
' view model's box type, copies the masked editor's password into the view model, and asks its
' container to close when Enter is released in the single-line editor.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports IxbeDor.Services.WindowService.Interfaces

Namespace Services.WindowService.Templates
    Public Class InputBox
        Implements ICloseDialogRequest
        Friend Event CloseRequested() Implements ICloseDialogRequest.CloseRequested

        Private Sub InputBox_Loaded(sender As Object, e As EventArgs) Handles Me.Loaded
            ' Focus is set only when the DataContext implements IInputBoxViewModel.
            If TypeOf (DataContext) Is IInputBoxViewModel Then
                Dim viewModel = CType(DataContext, IInputBoxViewModel)
                If viewModel.BoxType = Enums.InputBoxType.SingleLine Then
                    SmallInputBox.Searcher.Focus()
                    SmallInputBox.Searcher.SelectAll()
                ElseIf viewModel.BoxType = Enums.InputBoxType.MultiLine Then
                    LargeInputBox.Focus()
                ElseIf viewModel.BoxType = Enums.InputBoxType.Masked Then
                    MaskedInputBox.Focus()
                    MaskedInputBox.SelectAll()
                End If
            End If
        End Sub

        Private Sub MaskedInputBox_Updated(sender As Object, e As EventArgs)
            ' Each update overwrites UserInput with the current password; the DataContext must be
            ' an IInputBoxViewModel, or the cast throws.
            CType(Me.DataContext, IInputBoxViewModel).UserInput = MaskedInputBox.Password
        End Sub

        Private Sub SmallInputBox_KeyUp(sender As Object, e As KeyEventArgs)
            ' Enter raises CloseRequested, which BorderlessContainer answers by using its enabled
            ' default button.
            If e.Key = Key.Enter Then
                RaiseEvent CloseRequested()
            End If

        End Sub
    End Class
End Namespace
