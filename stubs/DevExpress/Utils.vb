' Stand-in for the part of DevExpress utilities (DevExpress.Utils) that the grid files name, which is
' not served: the three-state Boolean.
Namespace DevExpress.Utils
    Public Enum DefaultBoolean
        [True]
        [False]
    End Enum
End Namespace
