' Backs the input box dialog by holding the box type, question, hint and user input, and by
' building the button row in the constructor. Editable boxes get a submit button that returns Save
' and is enabled only for non-blank input, plus Cancel. Read-only boxes get one button that
' returns Ok. Dispose disposes and then clears the buttons.
Imports System.Windows
Imports IxbeDor.Classes
Imports IxbeDor.Services.WindowService.Interfaces

Namespace Services.WindowService.Templates.ViewModels

    Public Class InputBoxViewModel
        Inherits ViewModelBase
        Implements IInputBoxViewModel

        ''' <summary>
        ''' Type of input box that should be generated
        ''' </summary>
        Private _boxType As Enums.InputBoxType

        ''' <summary>
        ''' Current input provided by the user (or preffilled)
        ''' </summary>
        Private _userInput As String

        ''' <summary>
        ''' Question displayed to the user
        ''' </summary>
        Private _question As String

        ''' <summary>
        ''' Text displayed by default in input control
        ''' </summary>
        Private _hintText As String

        ''' <summary>
        ''' List of buttons that will be displayed in UI
        ''' </summary>
        Private _buttons As BindableCollection(Of Services.WindowService.Interfaces.IDialogButton) = New BindableCollection(Of Services.WindowService.Interfaces.IDialogButton)
        ''' <summary>
        ''' Determines if the inputbox should be read only
        ''' </summary>
        Private _IsReadOnly As Boolean

        Public Sub New(boxType As Enums.InputBoxType, question As String, Optional ByVal defaultValue As String = Nothing, Optional hintText As String = Nothing, Optional submitButtonText As String = Nothing, Optional isReadOnly As Boolean = False)

            _boxType = boxType
            _question = question
            ' defaultValue prefills UserInput; when it is Nothing, the submit button starts
            ' disabled.
            _userInput = defaultValue
            _hintText = hintText
            _IsReadOnly = isReadOnly
            If Not isReadOnly Then
                ' The submit text falls back to "SUBMIT" when it is blank or whitespace and is
                ' upper-cased otherwise; for example, "save changes" shows as "SAVE CHANGES".
                Buttons.Add(New Services.WindowService.Classes.DialogButton(If(String.IsNullOrWhiteSpace(submitButtonText), "SUBMIT", submitButtonText.ToUpperInvariant()), Enums.DialogResult.Save, AddressOf CanDefaultButtonExecute), False)
                Buttons.Add(New Services.WindowService.Classes.DialogButton("CANCEL", Enums.DialogResult.Cancel, Nothing), False)
            Else
                ' The read-only text is used as given, without upper-casing, and falls back to
                ' "OK" only when it is Nothing, unlike the whitespace check used for the submit
                ' button.
                Buttons.Add(New Services.WindowService.Classes.DialogButton(If(submitButtonText, "OK"), Enums.DialogResult.Ok, Nothing), False)
            End If
        End Sub

        Public ReadOnly Property BoxType As Enums.InputBoxType Implements IInputBoxViewModel.BoxType
            Get
                Return _boxType
            End Get
        End Property

        Public Property UserInput As String Implements IInputBoxViewModel.UserInput
            Get
                Return _userInput
            End Get
            Set(value As String)
                ' Writes go through the base class's SetProperty, keyed by the literal name
                ' "UserInput", so renaming the property means updating that string as well.
                SetProperty(_userInput, value, "UserInput")
            End Set
        End Property

        Public ReadOnly Property Question As String Implements IInputBoxViewModel.Question
            Get
                Return _question
            End Get
        End Property

        Public ReadOnly Property HintText As String Implements IInputBoxViewModel.HintText
            Get
                Return _hintText
            End Get
        End Property

        Private ReadOnly Property IInputBoxViewModel_ShowQuestion As Boolean Implements IInputBoxViewModel.ShowQuestion
            Get
                ' The question counts as shown when it is non-empty; unlike the submit check,
                ' whitespace alone counts here.
                Return Not String.IsNullOrEmpty(Question)
            End Get
        End Property

        Public ReadOnly Property Buttons As IxbeDor.Interfaces.IBindableCollection(Of IDialogButton) Implements IInputBoxViewModel.Buttons
            Get
                Return _buttons
            End Get
        End Property

        Public ReadOnly Property ShowClose As Boolean Implements IInputBoxViewModel.ShowClose
            Get
                ' Always False, so BorderlessContainer.CloseEnabled reports False for input boxes.
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Is the inputbox read only?
        ''' </summary>
        Public ReadOnly Property IsReadOnly As Boolean Implements IInputBoxViewModel.IsReadOnly
            Get
                Return _IsReadOnly
            End Get
        End Property


        ''' <summary>
        ''' Button is executable when the user has provided some input
        ''' </summary>
        Public Function CanDefaultButtonExecute() As Boolean
            ' Whitespace-only input keeps the submit button disabled.
            Return Not String.IsNullOrWhiteSpace(UserInput)
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls
        ''' <summary>
        ''' Buttons are disposed and cleared only on the first call made with disposing True. The
        ''' flag is set in every case, so any later call does nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    For Each itm In Buttons
                        itm.Dispose()
                    Next
                    Buttons.Clear()
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub
#End Region
    End Class

End Namespace
