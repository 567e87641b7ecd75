' Observable collection contracts. A non-generic base can suppress change notifications. A typed
' list adds add, range, move, replace and clear calls, each with an optional silent flag.
Imports System.ComponentModel
Imports System.Collections.Specialized

Namespace Interfaces
    Public Interface IBindableCollection
        Inherits INotifyCollectionChanged, INotifyPropertyChanged

        Property SuppressCollectionChanged As Boolean

    End Interface

    Public Interface IBindableCollection(Of T)
        Inherits IBindableCollection, IList(Of T)

        ''' <summary>
        ''' Shadows hides the inherited member of the same name, so callers through this interface
        ''' get the overload with the silent flag.
        ''' </summary>
        Shadows Sub Add(ByVal item As T, Optional ByVal silent As Boolean = False)
        Sub AddRange(ByVal items As IEnumerable(Of T), Optional ByVal silent As Boolean = False)
        Shadows Sub Move(ByVal source As Integer, ByVal destination As Integer, Optional silent As Boolean = False)
        Sub ReplaceWith(ByVal items As IEnumerable(Of T), Optional ByVal silent As Boolean = False)
        Shadows Sub Clear(Optional ByVal silent As Boolean = False)

    End Interface

End Namespace
