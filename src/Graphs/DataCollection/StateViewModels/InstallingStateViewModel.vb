' Declares a class with no members, holding no state or behaviour.
Namespace Graphs.DataCollection.StateViewModels
    Public Class InstallingStateViewModel
    End Class
End Namespace
