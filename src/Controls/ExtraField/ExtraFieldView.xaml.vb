' Turns four ICommand properties into events. Executing RaiseModifiedCommand, RaiseUndoCommand,
' RaiseResetCommand or RaiseViewFullEdfCommand raises Modified, Undo, Reset or ViewFullEdf, with
' the view as sender and Nothing as the event args. Undo and Reset share CanExecuteCommand, which
' enables them only for a view model that is not read-only. Modified checks the read-only flag
' inside its action, against DataContext. ViewFullEdf is given no CanExecute check.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports IxbeDor.Classes

Namespace Controls.ExtraField

#Region "EVENT HANDLER / RELAYCOMMAND PATTERN (should work backwards as well)"

    Partial Public Class ExtraFieldView

#Region "SetModifiedEvent"
        ''' <summary>
        ''' Shadows hides a base member of the same name, so handlers must be attached through an
        ''' ExtraFieldView reference.
        ''' </summary>
        Public Shadows Event Modified As RoutedEventHandler

        Dim _raiseModifiedCommand As ICommand = New RelayCommand(AddressOf RaiseModifiedAction)
        Public ReadOnly Property RaiseModifiedCommand As ICommand
            Get
                Return _raiseModifiedCommand
            End Get
        End Property
        ''' <summary>
        ''' We do not raise modification event if confirmation, comment, appraisal review 
        ''' or other readonly fields are clicked
        ''' </summary>
        ''' <param name="sender"></param>
        Private Sub RaiseModifiedAction(ByVal sender As Object)
            ' Reads DataContext rather than the command parameter; this requires DataContext to be
            ' an ExtraFieldViewModel.
            Dim VM As IxbeDor.Classes.ExtraFieldViewModel = DataContext
            If VM.IsReadOnly Then Return
            RaiseEvent Modified(Me, Nothing)
        End Sub

#End Region

#Region "SetUndoEvent"
        Public Event Undo As RoutedEventHandler
        Dim _raiseUndoCommand As ICommand = New RelayCommand(AddressOf RaiseUndoAction, AddressOf CanExecuteCommand)
        Public ReadOnly Property RaiseUndoCommand As ICommand
            Get
                Return _raiseUndoCommand
            End Get
        End Property

        Private Sub RaiseUndoAction(ByVal sender As Object)
            RaiseEvent Undo(Me, Nothing)
        End Sub

#End Region

#Region "SetResetEvent"
        Public Event Reset As RoutedEventHandler
        Dim _raiseResetCommand As ICommand = New RelayCommand(AddressOf RaiseResetAction, AddressOf CanExecuteCommand)
        Public ReadOnly Property RaiseResetCommand As ICommand
            Get
                Return _raiseResetCommand
            End Get
        End Property

        Private Sub RaiseResetAction(ByVal sender As Object)
            RaiseEvent Reset(Me, Nothing)
        End Sub

#End Region

        ''' <summary>
        ''' Checks the command parameter, not DataContext: Nothing or any other type returns False
        ''' and disables Undo and Reset.
        ''' </summary>
        Private Function CanExecuteCommand(ByVal param As Object) As Boolean
            Dim vm As IxbeDor.Classes.ExtraFieldViewModel = TryCast(param, IxbeDor.Classes.ExtraFieldViewModel)
            If vm IsNot Nothing Then
                Return Not vm.IsReadOnly
            End If
            Return False
        End Function

#Region "SetViewFullEdf"

        Public Event ViewFullEdf As RoutedEventHandler
        Dim _raiseViewFullEdf As ICommand = New RelayCommand(AddressOf RaiseViewFullEdfAction)
        Public ReadOnly Property RaiseViewFullEdfCommand As ICommand
            Get
                Return _raiseViewFullEdf
            End Get
        End Property
        Private Sub RaiseViewFullEdfAction(ByVal sender As Object)
            RaiseEvent ViewFullEdf(Me, Nothing)
        End Sub

#End Region

    End Class

#End Region '/EVENT HANDLER / RELAYCOMMAND PATTERN


End Namespace
