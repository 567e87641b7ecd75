' Declares window and dialog operations for view models. These cover creating windows, message and
' modal dialogs whose buttons come from a DialogButtons value or an IDialogButtonProvider, text
' input boxes that return strings, type registration and setting the parent window.
Imports System.Windows
Imports IxbeDor.Services.WindowService.Enums

Namespace Services.WindowService.Interfaces
    Public Interface IWindowService

        ''' <summary>
        ''' By default the window is opened at once and has no minimum size (0).
        ''' </summary>
        Function CreateWindow(viewModel As Object, title As String, Optional open As Boolean = True, Optional minWidth As Double = 0, Optional minHeight As Double = 0) As Window
        Function ShowDialog(content As String, title As String, buttons As DialogButtons) As DialogResult
        Function ShowDialog(content As String, title As String, provider As IDialogButtonProvider) As DialogResult
        ''' <summary>
        ''' Returns a Boolean rather than a DialogResult, and the action button text defaults to
        ''' YES.
        ''' </summary>
        Function ActionableResult(content As String, title As String, Optional actionButtonText As String = "YES") As Boolean
        Function ShowModal(viewModel As Object, title As String, buttons As DialogButtons, Optional allowResize As Boolean = True) As DialogResult
        Function ShowModal(viewModel As Object, view As FrameworkElement, title As String, provider As IDialogButtonProvider, Optional allowResize As Boolean = True) As DialogResult
        Function ShowModal(viewModel As IDialogButtonProvider, title As String, Optional allowResize As Boolean = True) As DialogResult

        ''' <summary>
        ''' The generic constraint requires TView to derive from UIElement.
        ''' </summary>
        Function RegisterType(Of TViewModel, TView As {UIElement})() As Boolean
        Function InputBox(question As String, title As String, Optional defaultValue As String = Nothing, Optional submitButtonText As String = Nothing, Optional hintText As String = Nothing) As String
        Function MultiLineInputBox(title As String, Optional question As String = Nothing, Optional defaultValue As String = Nothing, Optional submitButtonText As String = Nothing) As String
        Function MaskedInputBox(title As String) As String
        Sub SetParent(parentWindow As Window)
    End Interface

End Namespace
