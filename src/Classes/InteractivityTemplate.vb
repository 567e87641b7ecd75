' A DataTemplate subclass that types the InteractivityItems Template property.
Imports System.Windows

Namespace Classes
Public Class InteractivityTemplate
    Inherits DataTemplate
End Class
End Namespace
