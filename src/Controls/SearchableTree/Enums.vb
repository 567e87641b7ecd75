' A non-instantiable holder for the tree's selection mode enumeration.
Imports IxbeDor.Interfaces

Namespace Controls.SearchableTree
    Public NotInheritable Class Enums
        Private Sub New()
        End Sub

        Public Enum TreeSelectionMode
            [Default]
            CheckBox
        End Enum

    End Class
End Namespace
