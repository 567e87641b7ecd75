Namespace Controls.EmptyResultSetIndicator
''' <summary>
''' All content comes from the XAML. The code-behind only loads it.
''' </summary>
Public Class EmptyResultSetIndicator

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
End Namespace
