' Declares a single Boolean State that can be read and written.
Namespace Interfaces
    Public Interface IToggleItem
        Property State As Boolean
    End Interface
End Namespace
