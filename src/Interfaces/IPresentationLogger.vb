' Declares logging of an exception together with additional text.
Namespace Interfaces
    Public Interface IPresentationLogger
        Sub LogException(ex As Exception, additionalInfo As String)
    End Interface
End Namespace
