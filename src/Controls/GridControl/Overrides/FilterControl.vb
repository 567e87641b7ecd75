Imports System.Collections.Generic
Imports DevExpress.Xpf.Editors.Filtering
Imports DevExpress.Xpf.Grid

Namespace Controls.GridControl.Overrides
''' <summary>
''' Filter editor override. GetDefaultOperation returns Nothing, which for the ClauseType enum is
''' its zero value.
''' </summary>
Friend Class FilterControl
    Inherits DevExpress.Xpf.Editors.Filtering.FilterControl

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The fieldName argument is ignored, so every field receives the same default regardless of
    ''' its name or data type.
    ''' </summary>
    Protected Overrides Function GetDefaultOperation(fieldName As String) As DevExpress.Data.Filtering.Helpers.ClauseType
        Return Nothing
    End Function

End Class


''' <summary>
''' Filter column that accepts only the clauses contained in _allowedClauses.
''' </summary>
Friend Class GridFilterColumn
    Inherits DevExpress.Xpf.Grid.GridFilterColumn

    ''' <summary>
    ''' Shared and read-only, so one seven-entry array is the list for every column instance, and
    ''' adding a clause here widens all filter columns at once.
    ''' </summary>
    Private Shared ReadOnly _allowedClauses As IEnumerable(Of DevExpress.Data.Filtering.Helpers.ClauseType) = {
        DevExpress.Data.Filtering.Helpers.ClauseType.Equals, DevExpress.Data.Filtering.Helpers.ClauseType.DoesNotEqual,
        DevExpress.Data.Filtering.Helpers.ClauseType.Less, DevExpress.Data.Filtering.Helpers.ClauseType.LessOrEqual,
        DevExpress.Data.Filtering.Helpers.ClauseType.Greater, DevExpress.Data.Filtering.Helpers.ClauseType.GreaterOrEqual,
        DevExpress.Data.Filtering.Helpers.ClauseType.Contains}

    Public Sub New(column As ColumnBase, useDomainDataSourceRestrictions As Boolean, useWcfSource As Boolean)
        ' All three arguments pass straight to the base constructor, and this class adds no
        ' per-instance state.
        MyBase.New(column, useDomainDataSourceRestrictions, useWcfSource)
    End Sub

    Public Overrides Function IsValidClause(clause As DevExpress.Data.Filtering.Helpers.ClauseType) As Boolean

        ' Linear membership test against the shared list, so Greater returns True while BeginsWith
        ' returns False.
        Return _allowedClauses.Contains(clause)

    End Function
End Class
End Namespace
