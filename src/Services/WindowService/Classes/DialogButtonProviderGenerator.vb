Imports IxbeDor.Services.WindowService.Interfaces

Namespace Services.WindowService.Classes

    ''' <summary>
    ''' Builds dialog button providers, either from captions alone or from paired captions and
    ''' results.
    ''' </summary>
    Public NotInheritable Class ButtonProviderGenerator

        Private Sub New()

        End Sub

        ''' <summary>
        ''' Counts come from texts.Count and results.Count, so each sequence is walked more than
        ''' once and a lazily built sequence must give the same items every time; a null texts fails
        ''' in Count before any check passes.
        ''' </summary>
        Public Shared Function Generate(texts As IEnumerable(Of String),
                                        Optional results As IEnumerable(Of Enums.DialogResult) = Nothing) _
            As IDialogButtonProvider

            ' Without results, exactly two captions are required; the first maps to Ok and the
            ' last to Cancel.
            If results Is Nothing AndAlso texts.Count <> 2 Then
                ' Reached only when results are omitted, for example three captions with no
                ' results, since Ok and Cancel cannot be assigned to a third caption.
                Throw New ArgumentException("ButtonProviderGenerator.Generate: Can't infer DialogResults")
            ElseIf results IsNot Nothing AndAlso
                texts.Count <> results.Count Then
                ' For example three captions with two results; two empty sequences pass both
                ' checks and yield a provider with no buttons.
                Throw New ArgumentException("ButtonProviderGenerator.Generate: Different argument counts")
            End If

            ' Buttons are appended in caption order, so the provider lists them in the order the
            ' caller passed them.
            Dim buttonList As List(Of IDialogButton) = New List(Of IDialogButton)()

            If results IsNot Nothing Then

                For idx As Integer = 0 To texts.Count() - 1 Step 1
                    ' Pairing is positional: {"Save", "Discard"} with {Save, Cancel} makes Save
                    ' return Save and Discard return Cancel.
                    buttonList.Add(New DialogButton(texts(idx), results(idx)))
                Next

            Else
                ' Example: {"Apply", "Discard"} gives Apply returning Ok and Discard returning
                ' Cancel.
                buttonList.Add(New DialogButton(texts.First(), Enums.DialogResult.Ok))
                ' The count check above guarantees exactly two captions here, so First and Last
                ' are different elements even when their texts are equal.
                buttonList.Add(New DialogButton(texts.Last(), Enums.DialogResult.Cancel))

            End If

            ' Uses the one-argument base constructor, unlike EmptyButtonProvider, which passes
            ' True as a second argument.
            Return New DialogButtonProviderBase(buttonList)

        End Function

    End Class

    ''' <summary>
    ''' Has no buttons. It is the only preset that passes True for ShowClose.
    ''' </summary>
    Friend NotInheritable Class EmptyButtonProvider
        Inherits DialogButtonProviderBase

        Public Sub New()
            ' An empty array is passed rather than Nothing, so the base receives a real,
            ' zero-length button collection.
            MyBase.New(New IDialogButton() {},
                       True)

        End Sub

    End Class

    ''' <summary>
    ''' Each preset builds new DialogButton instances per construction, so disposing one provider
    ''' never affects another.
    ''' </summary>
    Friend NotInheritable Class OkButtonProvider
        Inherits DialogButtonProviderBase

        Public Sub New()
            MyBase.New(New IDialogButton() _
                       {New DialogButton(
                           "OK",
                           Enums.DialogResult.Ok)})

        End Sub

    End Class

    Friend NotInheritable Class OkCancelButtonProvider
        Inherits DialogButtonProviderBase

        Public Sub New()
            ' Button order follows the array, so OK comes before CANCEL.
            MyBase.New(New IDialogButton() _
                       {New DialogButton(
                            "OK",
                            Enums.DialogResult.Ok),
                        New DialogButton(
                            "CANCEL",
                            Enums.DialogResult.Cancel)})

        End Sub

    End Class

    Friend NotInheritable Class YesNoButtonProvider
        Inherits DialogButtonProviderBase

        Public Sub New()
            ' YES precedes NO; the captions are fixed upper-case strings, not localized text.
            MyBase.New(New IDialogButton() _
                       {New DialogButton(
                            "YES",
                            Enums.DialogResult.Yes),
                        New DialogButton(
                            "NO",
                            Enums.DialogResult.No)})

        End Sub

    End Class

    Friend NotInheritable Class YesNoCancelButtonProvider
        Inherits DialogButtonProviderBase

        Public Sub New()
            ' Same YES and NO pair as YesNoButtonProvider, with CANCEL added last.
            MyBase.New(New IDialogButton() _
                       {New DialogButton(
                            "YES",
                            Enums.DialogResult.Yes),
                        New DialogButton(
                            "NO",
                            Enums.DialogResult.No),
                        New DialogButton(
                            "CANCEL",
                            Enums.DialogResult.Cancel)})

        End Sub

    End Class

    Friend NotInheritable Class SaveCancelButtonProvider
        Inherits DialogButtonProviderBase

        Public Sub New()
            ' SAVE maps to the Save result rather than Ok, so callers must test for Save.
            MyBase.New(New IDialogButton() _
                       {New DialogButton(
                           "SAVE",
                           Enums.DialogResult.Save),
                        New DialogButton(
                           "CANCEL",
                           Enums.DialogResult.Cancel)})

        End Sub

    End Class

End Namespace
