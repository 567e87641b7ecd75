' Code-behind for a user control whose constructor only loads its XAML-defined content.
Imports System.Windows.Controls

<Obsolete("Use Controls.ComboBoxSelector instead")>
Partial Public Class ComboBoxDialog : Inherits UserControl
    Public Sub New()
        Me.InitializeComponent()
    End Sub
End Class
