' Subclasses the DevExpress grid TableView without adding or changing any members.
Imports DevExpress.Xpf.Grid

Namespace Controls.GridControl.Classes
    Public Class TableView
        Inherits DevExpress.Xpf.Grid.TableView
    End Class

End Namespace
