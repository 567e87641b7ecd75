' Holds a credentials dialog's username and two password fields, and exposes its confirm and
' cancel actions twice: as DevExpress UICommand objects (OK, Cancel) and as a bindable collection
' of dialog buttons (SUBMIT, CANCEL). The OK command's can-execute check and the SUBMIT button's
' delegate both call PasswordFieldsMatch. So confirming is only possible when both password fields
' are non-empty and equal. Both constructors build the commands and buttons first. The
' three-argument constructor then assigns the initial values through the property setters.
Imports IxbeDor.Classes
Imports IxbeDor.Interfaces
Imports IxbeDor.Localization
Imports IxbeDor.Services.WindowService.Classes
Imports IxbeDor.Services.WindowService.Enums
Imports IxbeDor.Services.WindowService.Interfaces
Imports DevExpress.Mvvm
Imports System.Windows

Namespace Services.DialogServiceTemplates
    Public Class CredentialsDialogViewModel
        Inherits ViewModelBase
        Implements IxbeDor.Services.Interfaces.IPredefinedButtonsDialogViewModel
        Implements IDisposable
        Implements IDialogButtonProvider

        ''' <summary>
        ''' Used only during construction, to read the localized OK and Cancel captions from the
        ''' Global group of its LocalizationService.
        ''' </summary>
        Dim _localizer As New LocalizationExtension()
        Dim _okUICommand As UICommand
        Dim _cancelUICommand As UICommand
        Dim _uiCommands As IEnumerable(Of UICommand)
        Dim _userName As String
        Dim _password As String
        Dim _passwordConfirm As String
        Dim _buttons As IxbeDor.Classes.BindableCollection(Of IDialogButton)

        Public ReadOnly Property UICommands As IEnumerable(Of UICommand) Implements IxbeDor.Services.Interfaces.IPredefinedButtonsDialogViewModel.UICommands
            Get
                Return _uiCommands
            End Get
        End Property

        Public Property Username As String
            Get
                Return _userName
            End Get
            Set(value As String)
                ' SetProperty stores the value and raises PropertyChanged for Username. Unlike the
                ' password setters, it does not re-query the OK command, since PasswordFieldsMatch
                ' ignores the username.
                Me.SetProperty(_userName, value, "Username")
            End Set
        End Property
        Public Property Password As String
            Get
                Return _password
            End Get
            Set(value As String)
                Me.SetProperty(_password, value, "Password")
                ' Makes bound controls call PasswordFieldsMatch again after each edit. This needs
                ' _okUICommand to be built already, and the cast assumes its Command is the
                ' RelayCommand created in the constructor.
                CType(_okUICommand.Command, RelayCommand).OnCanExecuteChanged()
            End Set
        End Property

        Public Property PasswordConfirm As String

            Get
                Return _passwordConfirm
            End Get
            Set(value As String)
                Me.SetProperty(_passwordConfirm, value, "PasswordConfirm")
                CType(_okUICommand.Command, RelayCommand).OnCanExecuteChanged()
            End Set
        End Property

        Public Function PasswordFieldsMatch(param As Object) As Boolean
            ' The parameter is ignored. Examples: "abc" and "abc" give True, "abc" and "abd" give
            ' False, and two empty or Nothing values give False because emptiness is tested before
            ' equality.
            Return (Not String.IsNullOrEmpty(Me.Password) AndAlso Not String.IsNullOrEmpty(Me.PasswordConfirm) AndAlso Me.Password = Me.PasswordConfirm)
        End Function

        Public ReadOnly Property Buttons As IxbeDor.Interfaces.IBindableCollection(Of IDialogButton) Implements IDialogButtonProvider.Buttons
            Get
                Return Me._buttons
            End Get
        End Property

        Public ReadOnly Property ShowClose As Boolean Implements IDialogButtonProvider.ShowClose
            Get
                Return False
            End Get
        End Property

        Public Sub New()
            ' The OK command's execute action returns at once; what matters here is its
            ' can-execute check. The two Booleans passed to UICommand mark OK as the default
            ' command and Cancel, below, as the cancel command.
            _okUICommand = New UICommand(Nothing, _localizer.LocalizationService.GetString("Global", "OK", True), New RelayCommand(Sub(param)
                                                                                                                                  Return
                                                                                                                              End Sub, AddressOf PasswordFieldsMatch), True, False, Nothing)
            _cancelUICommand = New UICommand(Nothing, _localizer.LocalizationService.GetString("Global", "Cancel", True), Nothing, True, True, Nothing)

            _uiCommands = New List(Of UICommand) From {_okUICommand, _cancelUICommand}

            ' Each initializer pair calls Add with a DialogButton and False. SUBMIT gets a lambda,
            ' so PasswordFieldsMatch runs against the current field values whenever it is invoked;
            ' CANCEL gets none.
            _buttons = New IxbeDor.Classes.BindableCollection(Of IDialogButton) From {
                {New DialogButton("SUBMIT", DialogResult.Ok, Function() PasswordFieldsMatch(Nothing)), False},
                {New DialogButton("CANCEL", DialogResult.Cancel, Nothing), False}
                }
        End Sub

        Public Sub New(username As String, password As String, passwordConfirm As String)
            _okUICommand = New UICommand(Nothing, _localizer.LocalizationService.GetString("Global", "OK", True), New RelayCommand(Sub(param)
                                                                                                                                  Return
                                                                                                                              End Sub, AddressOf PasswordFieldsMatch), True, False, Nothing)
            _cancelUICommand = New UICommand(Nothing, _localizer.LocalizationService.GetString("Global", "Cancel", True), Nothing, True, True, Nothing)

            _uiCommands = New List(Of UICommand) From {_okUICommand, _cancelUICommand}
            _buttons = New IxbeDor.Classes.BindableCollection(Of IDialogButton) From {
                {New DialogButton("SUBMIT", DialogResult.Ok, Function() PasswordFieldsMatch(Nothing)), False},
                {New DialogButton("CANCEL", DialogResult.Cancel, Nothing), False}
                }

            ' These assignments must stay after the commands are built. The Password and
            ' PasswordConfirm setters dereference _okUICommand and would throw a
            ' NullReferenceException while it is still Nothing.
            Me.Username = username
            Me.Password = password
            Me.PasswordConfirm = passwordConfirm
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
        End Sub
#End Region

    End Class
End Namespace
