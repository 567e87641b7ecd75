' Declares keyed view lookup: view types with parameterless constructors are registered per key
' and provided as FrameworkElements, and factories come as a generic method or a generic
' interface.
Imports System.Windows

Namespace Services.ViewFinder.Interfaces
    Public Interface IViewFinderFactory
        Function Create(Of TKey)() As IViewFinder(Of TKey)
    End Interface

    Public Interface IViewFinderFactory(Of TKey)
        Function Create() As IViewFinder(Of TKey)
    End Interface

    Public Interface IViewFinder(Of TKey)
        Sub Register(Of TView As {New, FrameworkElement})(key As TKey)
        Function ProvideView(key As TKey) As FrameworkElement
    End Interface
End Namespace
