' Asynchronously creates a keyed item of type T from an untyped parameter.
Imports System.Threading.Tasks

Namespace Interfaces
    Public Interface IKeyedItemCreator(Of T As IKeyedItem)

        Function CreateKeyedItem(ByVal param As Object) As Task(Of T)

    End Interface
End Namespace
