Namespace Classes
    ''' <summary>
    ''' Resource keys of the library's interface colours. The resources behind them are in
    ''' Classes/InterfaceColors.xaml; a host may define the same keys to recolour the controls.
    ''' TreeText_Idle keys a Color, the others key brushes.
    ''' </summary>
    Public NotInheritable Class InterfaceColors
        Private Sub New()
        End Sub

        Public Shared ReadOnly TreeIcon_Idle As New ComponentResourceKey(GetType(InterfaceColors), NameOf(TreeIcon_Idle))
        Public Shared ReadOnly TreeDraggingIndicator_Idle As New ComponentResourceKey(GetType(InterfaceColors), NameOf(TreeDraggingIndicator_Idle))
        Public Shared ReadOnly TreeBackgroundSelected As New ComponentResourceKey(GetType(InterfaceColors), NameOf(TreeBackgroundSelected))
        Public Shared ReadOnly TreeText_Idle As New ComponentResourceKey(GetType(InterfaceColors), NameOf(TreeText_Idle))
    End Class
End Namespace
