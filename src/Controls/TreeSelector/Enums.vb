' Holds the Default/CheckBox selection-mode enum; the private constructor blocks instantiation.
Namespace Controls.TreeSelector
Public NotInheritable Class Enums
    Private Sub New()
    End Sub

    Public Enum TreeSelectionMode
        [Default] = 0
        CheckBox = 1
    End Enum
End Class
End Namespace
