' Code-behind for a CustomTile-derived control whose constructor loads its XAML markup.
Imports IxbeDor.Classes

Namespace Integrations.Controls
    Public Class ComputerScreenPluginDataTile
        Inherits CustomTile

        Public Sub New()
            InitializeComponent()
        End Sub
    End Class
End Namespace
