' Holder of a permission command used for double-click.
Namespace Interfaces
    Public Interface IDoubleClickCommandHolder
        ReadOnly Property DoubleClickCommand As IPermissionCommand
    End Interface
End Namespace
