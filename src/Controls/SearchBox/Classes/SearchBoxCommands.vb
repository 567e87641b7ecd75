Imports System.Windows.Input

Namespace Controls.SearchBox.Classes

    ''' <summary>
    ''' Static holder for commands. One command instance serves every SearchBox, and the command
    ''' parameter says which box to act on.
    ''' </summary>
    Friend NotInheritable Class SearchBoxCommands

        ''' <summary>
        ''' Initializes a new instance of the <see cref="SearchBoxCommands"/> class.
        ''' </summary>
        Private Sub New()

        End Sub

        ''' <summary>
        ''' The clear text command.<para/>
        ''' Resets the textbox.
        ''' </summary>
        Private Shared _clearTextCommand As ICommand = New RelayCommand(AddressOf ClearTextAction)

        ''' <summary>
        ''' Gets the clear text command.
        ''' </summary>
        ''' <value>The clear text command.</value>
        Public Shared ReadOnly Property ClearTextCommand() As ICommand
            Get
                Return _clearTextCommand
            End Get
        End Property

        ''' <summary>
        ''' Executes the clear text action.
        ''' <para/>
        ''' Clears the text and filters if it is configured to keep the text after enter.
        ''' </summary>
        ''' <param name="param">The param.</param>
        Private Shared Sub ClearTextAction(ByVal param As Object)
            ' The parameter must be the SearchBox itself, because DirectCast throws for any other
            ' type.
            Dim searchInstance As SearchBox = DirectCast(param, SearchBox)

            If Not String.IsNullOrEmpty(searchInstance.Text) Then searchInstance.Clear()
            ' Runs after Clear, so the command gets whatever Text holds once the box is cleared.
            ' With KeepTextAfterEnter set, clearing the box re-runs the search.
            If searchInstance.KeepTextAfterEnter AndAlso searchInstance.Command IsNot Nothing Then searchInstance.Command.Execute(searchInstance.Text)
        End Sub

        ''' <summary>
        ''' The enter dispatch command.<para/>
        ''' Determines if the search or the text clear function has to be called.
        ''' </summary>
        Private Shared _enterDispatchCommand As ICommand = New RelayCommand(AddressOf EnterDispatchAction)

        ''' <summary>
        ''' Gets the enter dispatch command.
        ''' </summary>
        ''' <value>The enter dispatch command.</value>
        Public Shared ReadOnly Property EnterDispatchCommand() As ICommand
            Get
                Return _enterDispatchCommand
            End Get
        End Property

        ''' <summary>
        ''' Executes the enter dispatch action.<para/>
        ''' Determines if the search or the text clear function has to be called.
        ''' </summary>
        ''' <param name="param">The param.</param>
        Private Shared Sub EnterDispatchAction(ByVal param As Object)
            ' The parameter must be the SearchBox itself, as in ClearTextAction.
            Dim searchInstance As SearchBox = DirectCast(param, SearchBox)

            If searchInstance.Command IsNot Nothing Then
                ' With KeepTextAfterEnter set, Enter runs the command even on empty text. Without
                ' it, empty text does nothing.
                If Not String.IsNullOrEmpty(searchInstance.Text) OrElse searchInstance.KeepTextAfterEnter Then
                    ' Execute comes before Clear so that the command still receives the typed
                    ' text.
                    searchInstance.Command.Execute(searchInstance.Text)
                    If Not searchInstance.KeepTextAfterEnter Then searchInstance.Clear()
                End If
            End If
        End Sub

    End Class

End Namespace
