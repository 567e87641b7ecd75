' Stand-in for DevExpress.Mvvm (the DevExpress MVVM framework), which is not served: UICommand, the
' dialog command the library hands to dialog windows and gets back from them, kept plain.
Imports System.Windows
Imports System.Windows.Input

Namespace DevExpress.Mvvm
    ''' <summary>
    ''' Gives the caption of a message box button.
    ''' </summary>
    Public Interface IMessageBoxButtonLocalizer
        Function Localize(result As MessageBoxResult) As String
    End Interface

    ''' <summary>
    ''' One dialog button: its caption, the command it runs, whether Enter or Escape picks it, and a
    ''' tag the caller reads back from the command that closed the dialog.
    ''' </summary>
    Public Class UICommand
        Public Sub New()
        End Sub

        Public Sub New(id As Object, caption As Object, command As ICommand, isDefault As Boolean, isCancel As Boolean, tag As Object)
            Me.Id = id
            Me.Caption = caption
            Me.Command = command
            Me.IsDefault = isDefault
            Me.IsCancel = isCancel
            Me.Tag = tag
        End Sub

        Public Property Id As Object
        Public Property Caption As Object
        Public Property Command As ICommand
        Public Property IsDefault As Boolean
        Public Property IsCancel As Boolean
        Public Property Tag As Object

        ''' <summary>
        ''' One command per button of the set, in the message box order; Id and Tag hold the
        ''' button's MessageBoxResult. The default is defaultButton or else the first button; the
        ''' cancel command is cancelButton or else Cancel, else No, where the set has it.
        ''' </summary>
        Public Shared Function GenerateFromMessageBoxButton(buttons As MessageBoxButton, localizer As IMessageBoxButtonLocalizer,
                                                            Optional defaultButton As MessageBoxResult? = Nothing,
                                                            Optional cancelButton As MessageBoxResult? = Nothing) As List(Of UICommand)
            Dim results As MessageBoxResult()
            Select Case buttons
                Case MessageBoxButton.OKCancel
                    results = {MessageBoxResult.OK, MessageBoxResult.Cancel}
                Case MessageBoxButton.YesNo
                    results = {MessageBoxResult.Yes, MessageBoxResult.No}
                Case MessageBoxButton.YesNoCancel
                    results = {MessageBoxResult.Yes, MessageBoxResult.No, MessageBoxResult.Cancel}
                Case Else
                    results = {MessageBoxResult.OK}
            End Select
            Dim defaultResult = If(defaultButton, results(0))
            Dim cancelResult = If(cancelButton, If(results.Contains(MessageBoxResult.Cancel), MessageBoxResult.Cancel, MessageBoxResult.No))
            Return results.Select(Function(r) New UICommand(r, If(localizer Is Nothing, r.ToString(), localizer.Localize(r)), Nothing,
                                                            r = defaultResult, r = cancelResult, r)).ToList()
        End Function
    End Class
End Namespace
