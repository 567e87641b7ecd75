' A context-menu entry for explorer nodes. The constructor takes the command first but passes the
' header first to ContextMenuItem.
Imports IxbeDor.Classes
Imports IxbeDor.Interfaces

Namespace Controls.CategoryExplorer.Classes
Public Class CategoryExplorerMenuItem
    Inherits ContextMenuItem
    Implements Interfaces.ICategoryExplorerMenuItem

    Public Sub New (command As IPermissionCommand, header As String, Optional commandParameter as Object = Nothing)
        MyBase.New(header, command, commandParameter)
    End Sub
End Class
End Namespace
