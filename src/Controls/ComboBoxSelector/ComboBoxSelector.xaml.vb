' Declares the code-behind class for the selector control; it adds no members.
Namespace Controls.ComboBoxSelector
Public Class ComboBoxSelector

End Class
End Namespace
