Namespace Controls.GridControl
    ''' <summary>
    ''' Only a holder for enums; the private constructor and NotInheritable stop it from being
    ''' instantiated or subclassed.
    ''' </summary>
    Public NotInheritable Class Enums
        Private Sub New()
        End Sub
        ''' <summary>
        ''' Flags: values combine, e.g. ColumnChooser Or FilterEditor = 3.
        ''' </summary>
        <Flags()>
        Public Enum ColumnMenuItem
            ''' <summary>
            ''' Zero is the empty set, so HasFlag(None) is always true.
            ''' </summary>
            None = 0
            ColumnChooser = 1
            FilterEditor = 2
        End Enum

        ''' <summary>
        ''' Not a Flags enum, so exactly one alignment applies.
        ''' </summary>
        Public Enum ColumnContentAlignment
            Left = 0
            Center = 1
            Right = 2
            Stretch = 3
        End Enum
    End Class

End Namespace
