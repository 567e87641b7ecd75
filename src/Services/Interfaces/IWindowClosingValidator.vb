' Declares a Boolean CanClose check taking no arguments.
Namespace Services.Interfaces
    Public Interface IWindowClosingValidator
        Function CanClose() As Boolean
    End Interface
End Namespace
