' Active flag with change notification, so bindings see changes to IsActive.
Imports System.ComponentModel

Namespace Interfaces
    Public Interface IActiveState
        Inherits INotifyPropertyChanged

        Property IsActive As Boolean
    End Interface

End Namespace
