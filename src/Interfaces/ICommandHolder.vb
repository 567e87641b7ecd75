' Holder of a permission command and the parameter passed with it.
Namespace Interfaces
    Public Interface ICommandHolder
        ReadOnly Property Command As IPermissionCommand

        Property CommandParameter As Object
    End Interface
End Namespace
