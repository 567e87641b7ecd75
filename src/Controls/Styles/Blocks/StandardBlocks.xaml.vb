Namespace Controls.Styles.Blocks
    ''' <summary>
    ''' The standard blocks dictionary; the dialog templates merge an instance into their resources.
    ''' </summary>
    Partial Public Class StandardBlocks
        Inherits ResourceDictionary

        Public Sub New()
            InitializeComponent()
        End Sub
    End Class
End Namespace
