' Declares a view provider without keys, a generic variant that registers one view type with a
' parameterless constructor, and a factory that creates that variant.
Imports System.Windows

Namespace Services.ViewFinder.Interfaces
    Public Interface ISingleViewFinder
        Function ProvideView() As FrameworkElement
    End Interface

    Public Interface ISingleViewFinderFactory(Of TKey)
        Function Create() As ISingleViewFinder(Of TKey)
    End Interface

    Public Interface ISingleViewFinder(Of TKey)
        Inherits ISingleViewFinder

        Sub Register(Of TView As {New, FrameworkElement})()
    End Interface
End Namespace
