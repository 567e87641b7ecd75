Imports DevExpress.Xpf.Grid
Imports DevExpress.Data.Filtering.Helpers

Namespace Controls
    ''' <summary>
    ''' Only allows Equals, DoesNotEqual, Less, LessOrEqual, Greater, GreaterOrEqual and Contains as clause types.
    ''' </summary>
    Public Class LTLimitedGridFilterColumn
        Inherits DevExpress.Xpf.Grid.GridFilterColumn

        ''' <summary>
        ''' Created by LTTableView.CreateFilterColumn when LimitedFilters is True; all arguments go
        ''' straight to the base filter column.
        ''' </summary>
        Public Sub New(column As ColumnBase, useDomainDataSourceRestrictions As Boolean, useWcfSource As Boolean)
            MyBase.New(column, useDomainDataSourceRestrictions, useWcfSource)
        End Sub

        ''' <summary>
        ''' Any clause type not listed in the first case returns False and is not offered in the
        ''' filter editor.
        ''' </summary>
        Public Overrides Function IsValidClause(clause As ClauseType) As Boolean
            ' override so that only a subset of the clause types is offered
            Select Case clause
                Case ClauseType.Equals, ClauseType.DoesNotEqual, ClauseType.Less, ClauseType.LessOrEqual, ClauseType.Greater, ClauseType.GreaterOrEqual, ClauseType.Contains
                    Return True
                Case Else
                    Return False
            End Select
        End Function
    End Class
End Namespace
