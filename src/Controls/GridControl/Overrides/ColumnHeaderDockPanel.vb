' A subclass of the DevExpress grid column header dock panel that adds no behaviour of its own
' beyond the base type.
Namespace Controls.GridControl.Overrides
Public Class ColumnHeaderDockPanel
    Inherits DevExpress.Xpf.Grid.ColumnHeaderDockPanel

    Public Sub New()
        MyBase.New()

    End Sub

    Private Sub Me_ManipulationStarted(ByVal s As Object, ByVal e As Windows.Input.ManipulationStartedEventArgs) Handles Me.ManipulationStarted

    End Sub

    Private Sub Me_ManipulationCompleted(ByVal s As Object, ByVal e As Windows.Input.ManipulationCompletedEventArgs) Handles Me.ManipulationCompleted

    End Sub

End Class
End Namespace
