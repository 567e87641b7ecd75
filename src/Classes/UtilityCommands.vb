Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports IxbeDor.AttachedProperties

Namespace Classes
	''' <summary>
	''' The constructor is private, so this class only exposes shared commands.
	''' </summary>
	Class UtilityCommands
		Private Sub New()
		End Sub
		''' <summary>
		''' One shared instance serves every binding. The command parameter is ignored.
		''' </summary>
		Private Shared _windowMouseDownCommand As ICommand = New RelayCommand(AddressOf WindowMouseDownAction)
		Public Shared ReadOnly Property WindowMouseDownCommand() As ICommand
			Get
				Return _windowMouseDownCommand
			End Get
		End Property

        Private Shared Sub WindowMouseDownAction(param As Object)
            Dim textbox = TryCast(System.Windows.Input.Keyboard.FocusedElement, TextBox)
            ' Do nothing if the focused element is not a textbox
            If textbox Is Nothing Then
                Return
            End If

            ' Clear focus and fire lost focus if the control isnt certain it would like to hold onto focus
            If TextBoxHelper.GetKeepFocus(textbox) = False Then
                ' ClearFocus only drops keyboard focus. Raising LostFocus by hand lets handlers
                ' listening for LostFocus run.
                System.Windows.Input.Keyboard.ClearFocus()
                textbox.RaiseEvent(New RoutedEventArgs(UIElement.LostFocusEvent))
            End If
        End Sub
    End Class

End Namespace
