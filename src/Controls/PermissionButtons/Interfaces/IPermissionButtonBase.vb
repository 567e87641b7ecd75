' Friend-only contract for permission buttons: the visibility used when not allowed, a visibility
' lock, the permission command, and a handler with the EventHandler signature.
Imports System.Windows
Imports IxbeDor.Interfaces

Namespace Controls.PermissionButtons.Interfaces
    Friend Interface IPermissionButtonBase

        Property DisallowedVisibilityState As Visibility
        Property VisibilityLock As Boolean
        ReadOnly Property PermissionCommand As IPermissionCommand
        Sub OnCanExecuteChanged(ByVal sender As Object, ByVal e As EventArgs)

    End Interface
End Namespace
