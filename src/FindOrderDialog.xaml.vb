' Second half of a partial class whose parameterless constructor runs no code.
Partial Public Class FindOrderDialog
    Public Sub New()

    End Sub
End Class
