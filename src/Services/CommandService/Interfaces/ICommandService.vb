' Declares a registry of ICommand instances keyed by Guid, with add-or-update, try-add, get,
' try-get through ByRef, an existence check, a count and removal.
Imports System.Windows.Input

Namespace Services.CommandService.Interfaces
    Public Interface ICommandService
        Sub AddOrUpdateCommand(key As Guid, command As ICommand)
        Function Count() As Integer
        Sub Remove(key As Guid)
        Sub RemoveAll()
        Function Exists(key As Guid) As Boolean
        Function GetCommand(key As Guid) As ICommand
        Function TryGetCommand(key As Guid, ByRef command As ICommand) As Boolean
        Function TryAddComand(key As Guid, command As ICommand) As Boolean
    End Interface
End Namespace
