' Stand-in for DevExpress MVVM behaviours (DevExpress.Mvvm.UI.Interactivity), which are not served: the
' base of the library's behaviours, with the element they are attached to and the steps they override.
Imports System.Windows

Namespace DevExpress.Mvvm.UI.Interactivity
    Public MustInherit Class Behavior(Of T As DependencyObject)
        Inherits DependencyObject

        Public ReadOnly Property AssociatedObject As T

        Protected Overridable Sub OnAttached()
        End Sub

        Protected Overridable Sub OnDetaching()
        End Sub
    End Class
End Namespace
