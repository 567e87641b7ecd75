' Stand-in for the parts of DevExpress data (DevExpress.Data) that the grid files name, which are
' not served: sort order, the placeholder of a row not loaded yet, and column information.
Namespace DevExpress.Data
    Public Enum ColumnSortOrder
        None
    End Enum

    ''' <summary>
    ''' Stands for a row whose data has not arrived yet.
    ''' </summary>
    Partial Public Class NotLoadedObject
    End Class

    Public Interface IDataColumnInfo
        ReadOnly Property FieldName As String
    End Interface
End Namespace
