' A DevExpress default column chooser state whose size is set to 298 by 385 on construction.
Imports DevExpress.Xpf.Core

Namespace Controls.GridControl.Overrides
Friend Class ColumnChooserState
    Inherits DefaultColumnChooserState

    Public Shared ReadOnly Width As Double = 298

    Public Shared ReadOnly Height As Double = 385

    Public Sub New()
        Size = New System.Windows.Size(Width, Height)
    End Sub
End Class
End Namespace
