' Code-behind for the icon button; XAML child content goes into CustomContent.
Imports System.Windows
Imports IxbeDor.Controls.Buttons.IconButton.Classes

Namespace Controls.Buttons.IconButton
<System.Windows.Markup.ContentProperty("CustomContent")>
Public Class IconButton

    Public Property CustomContent As FrameworkElement
End Class
End Namespace
