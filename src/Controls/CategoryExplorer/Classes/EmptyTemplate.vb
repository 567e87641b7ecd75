' A DataTemplate that also carries a settable Guid.
Imports System.Windows

Namespace Controls.CategoryExplorer.Classes
Public Class EmptyTemplate
    Inherits DataTemplate

    Public Property Guid As Guid
End Class
End Namespace
