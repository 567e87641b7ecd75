' Code-behind for a user control whose constructor only loads its XAML-defined content.
Imports System.Windows.Controls

Namespace Controls.GridControl.Views
    Partial Class FilterControl
        Inherits UserControl

        Public Sub New()
            Me.InitializeComponent()
        End Sub
    End Class
End Namespace
