' Command that can also be run as an awaitable Task through ExecuteAsync.
Imports System.Threading.Tasks
Imports System.Windows.Input

Namespace Interfaces
    Public Interface IAsyncCommand
        Inherits ICommand

        Overloads Function ExecuteAsync(ByVal param As Object) As Task

    End Interface
End Namespace
