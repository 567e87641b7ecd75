Imports System.ComponentModel

Namespace Interfaces
    ''' <summary>
    ''' An item that holds child items. Change notification comes with it, so views can follow the
    ''' parent's properties as well as its children.
    ''' </summary>
    Public Interface IParent(Of T)
        Inherits INotifyPropertyChanged

        ReadOnly Property Children As IBindableCollection(Of T)
    End Interface
End Namespace
