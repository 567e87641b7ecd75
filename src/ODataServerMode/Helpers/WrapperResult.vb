Namespace ODataServerMode.Helpers
    ''' <summary>
    ''' Rows read from a query, with the value of one field for each row, in the same order.
    ''' </summary>
    Public Class WrapperResult
        Public ReadOnly Property FieldList As New List(Of Object)()
        Public ReadOnly Property ElementList As New List(Of Object)()
    End Class
End Namespace
