Imports DevExpress.Xpf.Grid

Namespace Controls.GridControl.Classes
Partial Friend NotInheritable Class Commands

    ''' <summary>
    ''' The parameter is the grid view, or an element inside the grid, whose column chooser closes.
    ''' </summary>
    Private Shared Sub CloseColumnChooserAction(param As Object)
        Dim view = If(TryCast(param, DataViewBase), If(TypeOf param Is DependencyObject, DataControlBase.GetActiveView(DirectCast(param, DependencyObject)), Nothing))
        If view IsNot Nothing Then view.HideColumnChooser()
    End Sub

End Class
End Namespace
