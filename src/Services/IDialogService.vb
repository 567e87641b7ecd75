Imports IxbeDor.Services.Interfaces
Imports System.Collections
Imports DevExpress.Mvvm
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows

Namespace Services
''' <summary>
''' Aplikacja ma Usługi modułowe, IDialogService daje możliwosć otwierania Dialogów/Window
''' z ViewModelu.
''' </summary>
<Obsolete("Use IWindowService instead")>
Public Interface IDialogService

    ''' <summary>
    ''' Resizing stays off unless canResize is True, and title may be left as Nothing.
    ''' </summary>
    Sub OpenWindow(ByVal viewModel As Object, Optional title As String = Nothing, Optional canResize As Boolean = False)

    ''' <summary>
    ''' action receives a sender and EventArgs, matching the usual event handler shape.
    ''' </summary>
    Sub OpenWindow(ByVal title As String, ByVal viewModel As Object, ByVal action As Action(Of Object, EventArgs))

    Property UseWinUI As Boolean

    ''' <summary>
    ''' UseWin8Style set to Nothing means no explicit style choice, while True or False states one.
    ''' </summary>
    Function ShowDialog(dialogCommands As IEnumerable(Of UICommand), title As String, viewModel As Object, Optional UseWin8Style As Boolean? = Nothing) As UICommand
    Function ShowDialog(title As String, buttons As DialogButtons, viewModel As Object, Optional UseWin8Style As Boolean? = Nothing) As DialogResult
    Function ShowDialog(message As String, title As String, buttons As DialogButtons, Optional UseWin8Style As Boolean? = Nothing) As DialogResult
    Function ShowDialog(message As String, title As String, buttons As DialogButtons, defaultResult As DialogResult, Optional UseWin8Style As Boolean? = Nothing) As DialogResult
    Sub SetView(window As Window)
    Sub ClearView()
    Function ShowDialog(title As String, viewModel As Services.Interfaces.IPredefinedButtonsDialogViewModel, Optional UseWin8Style As Boolean? = Nothing) As UICommand

    ''' <summary>
    ''' Określa jakie przyciski mają się pojawić w dialogu.
    ''' </summary>
    Enum DialogButtons
        ''' <summary>
        ''' The implicit values follow declaration order: Ok 0, OkCancel 1, YesNo 2, YesNoCancel 3.
        ''' </summary>
        Ok
        OkCancel
        YesNo
        YesNoCancel
    End Enum

    ''' <summary>
    ''' Odpowiedź dialogu. Ok wskazuje, że użytkownik wcisnął "Ok", Cancel - "Cancel".
    ''' </summary>
    Enum DialogResult
        ''' <summary>
        ''' The implicit values are Ok 0, Cancel 1, Yes 2 and No 3. Inserting a member earlier
        ''' shifts the numbers of every member after it.
        ''' </summary>
        Ok
        Cancel
#Region "Wersja 1 Start"
        Yes      ' Yes was choosen
        No       ' No was choosen
#End Region
        ' Wersja 1 End
    End Enum

End Interface
End Namespace
