' Stand-in for DevExpress.Utils.Localization, which is not served: the base of the string tables
' whose active instance gives DevExpress controls their captions.
Namespace DevExpress.Utils.Localization
    ''' <summary>
    ''' A table of strings keyed by T, filled by PopulateStringTable on first use. Active is the
    ''' instance in use for T.
    ''' </summary>
    Public MustInherit Class XtraLocalizer(Of T As Structure)
        Private ReadOnly _strings As New Dictionary(Of T, String)
        Private _populated As Boolean

        Public Shared Property Active As XtraLocalizer(Of T)

        Protected Overridable Sub PopulateStringTable()
        End Sub

        Protected Sub AddString(id As T, str As String)
            _strings(id) = str
        End Sub

        ''' <summary>
        ''' The string for id, or the id's name where the table holds none.
        ''' </summary>
        Public Function GetLocalizedString(id As T) As String
            If Not _populated Then
                _populated = True
                PopulateStringTable()
            End If
            Dim str As String = Nothing
            Return If(_strings.TryGetValue(id, str), str, id.ToString())
        End Function
    End Class
End Namespace
