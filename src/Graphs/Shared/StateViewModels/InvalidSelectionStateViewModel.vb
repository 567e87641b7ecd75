' Declares a class with no members of its own.
Namespace Graphs.Shared.StateViewModels
Public Class InvalidSelectionStateViewModel

End Class
End Namespace
