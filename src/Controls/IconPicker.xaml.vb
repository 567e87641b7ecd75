' Exposes every value of the Icons enumeration as a list that is built on the first read and
' cached.
Imports IxbeDor.Classes.Constants
Imports IxbeDor.Services.IconService
Namespace Controls
Public Class IconPicker


    Private _iconsEnum As IList(Of Icons)
    Public ReadOnly Property IconsEnum As IList(Of Icons)
        Get
            ' Later reads return the same list instance, so a change a caller makes to the list
            ' persists.
            If _iconsEnum Is Nothing Then
                _iconsEnum = New List(Of Icons)
                Dim iconValues = [Enum].GetValues(GetType(Icons))
                For Each icon In iconValues
                    _iconsEnum.Add(icon)
                Next
            End If
            Return _iconsEnum
        End Get
    End Property


End Class
End Namespace
