' Declares a single Update method that takes untyped data.
Namespace Interfaces
    Public Interface IUpdateReceiver
        Sub Update(data As Object)
    End Interface
End Namespace
