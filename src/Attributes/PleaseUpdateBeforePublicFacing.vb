Namespace Attributes
    ''' <summary>
    ''' Marks code that must be reworked before it is offered outside the library; the text says why.
    ''' </summary>
    <AttributeUsage(AttributeTargets.All, AllowMultiple:=True)>
    Public NotInheritable Class PleaseUpdateBeforePublicFacing
        Inherits Attribute

        Public Sub New(reason As String)
            Me.Reason = reason
        End Sub

        Public ReadOnly Property Reason As String
    End Class
End Namespace
