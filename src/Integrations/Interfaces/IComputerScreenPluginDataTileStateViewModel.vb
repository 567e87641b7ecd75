' Data tile state view model that can switch to another object id.
Namespace Integrations.Interfaces
    Public Interface IComputerScreenPluginDataTileStateViewModel
        Inherits IDataTileStateViewModel

        Sub ChangeContext(ByVal objectId As Integer)
    End Interface
End Namespace
