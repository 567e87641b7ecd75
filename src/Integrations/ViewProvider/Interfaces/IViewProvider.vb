' Covariant provider of a view, its title and a data context built from the host; views need a
' parameterless constructor.
Imports System.Windows
Imports EvvaLin.Interfaces

Namespace Integrations.ViewProvider.Interfaces
    Public Interface IViewProvider(Of Out TView As {New, FrameworkElement}, Out TDataContext As Class)

        Function GetViewTitle() As String
        Function CreateView() As TView
        Function CreateDataContext(ByVal host As IControlCenter6) As TDataContext

    End Interface

End Namespace
