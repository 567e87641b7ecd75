' Stand-in for DevExpress MVVM behaviours (DevExpress.Mvvm.UI.Interactivity), which are not served: a
' behaviour that attaches to and detaches from one element.
Imports System.Windows

Namespace DevExpress.Mvvm.UI.Interactivity
    Public MustInherit Class Behavior(Of T As DependencyObject)
        Inherits DependencyObject

        Public ReadOnly Property AssociatedObject As T

        Public Sub Attach(element As T)
            If element Is _AssociatedObject Then Return
            If _AssociatedObject IsNot Nothing Then Throw New InvalidOperationException("Already attached to another object.")
            _AssociatedObject = element
            OnAttached()
        End Sub

        Public Sub Detach()
            If _AssociatedObject Is Nothing Then Return
            OnDetaching()
            _AssociatedObject = Nothing
        End Sub

        Protected Overridable Sub OnAttached()
        End Sub

        Protected Overridable Sub OnDetaching()
        End Sub
    End Class
End Namespace
