' Takes over the grid column provider's filtering and search highlighting by reading and writing
' non-public members of the DevExpress base classes through reflection. The shared constructor
' looks those members up once by name. UpdateFilter stores new search text, condition and
' criteria, then UpdateColumns refreshes the columns and applies the filter. The filter step ends
' by rebuilding the column highlighting and the text highlighting. Every step works on the
' instance's own base state, so the order is: store the values, run UpdateGridFilterNew, then
' highlight.
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpf.Editors
Imports DevExpress.Xpf.Editors.Native
Imports DevExpress.Xpf.Editors.Helpers
Imports DevExpress.Xpf.Grid
Imports System.Reflection
Imports System.Windows
Namespace Controls.GridControl.Overrides
Class GridControlColumnProvider
    Inherits GridControlColumnProviderBase

    Private Shared _searchStringInfo As PropertyInfo
    Private Shared _filterConditionInfo As PropertyInfo
    Private Shared _filterCriteriaInfo As PropertyInfo
    Private Shared _extraFilterInfo As PropertyInfo
    Private Shared _oldFilterCriteriaInfo As FieldInfo
    Private Shared _oldColumnsInfo As FieldInfo
    Private Shared _allHighlighingPropertiesInfo As FieldInfo
    Private Shared _searchStringFieldInfo As FieldInfo
    Private Shared _oldSearchStringInfo As FieldInfo
    Private Shared _applyColumnsHighlighting As MethodInfo
    Private Shared _updateViewHighlightingTextInfo As MethodInfo

    ''' <summary>
    ''' Each lookup needs the named non-public member to exist on the base type; if it is missing,
    ''' the field is Nothing and its first use throws.
    ''' </summary>
    Shared Sub New()
        _searchStringInfo = GetType(GridControlColumnProviderBase).GetProperty("SearchString", BindingFlags.NonPublic Or BindingFlags.Instance)
        _filterConditionInfo = GetType(GridControlColumnProviderBase).GetProperty("FilterCondition", BindingFlags.NonPublic Or BindingFlags.Instance)
        _filterCriteriaInfo = GetType(GridControlColumnProviderBase).GetProperty("FilterCriteria", BindingFlags.NonPublic Or BindingFlags.Instance)
        _extraFilterInfo = GetType(DataControlBase).GetProperty("ExtraFilter", BindingFlags.Instance Or BindingFlags.NonPublic)
        _oldFilterCriteriaInfo = GetType(GridControlColumnProviderBase).GetField("oldFilterCriteria", BindingFlags.NonPublic Or BindingFlags.Instance)
        _oldColumnsInfo = GetType(GridControlColumnProviderBase).GetField("oldColumns", BindingFlags.NonPublic Or BindingFlags.Instance)
        _allHighlighingPropertiesInfo = GetType(GridControlColumnProviderBase).GetField("allHighlighingProperties", BindingFlags.NonPublic Or BindingFlags.Instance)
        _searchStringFieldInfo = GetType(GridControlColumnProviderBase).GetField("searchString", BindingFlags.NonPublic Or BindingFlags.Instance)
        _oldSearchStringInfo = GetType(GridControlColumnProviderBase).GetField("oldSearchString", BindingFlags.NonPublic Or BindingFlags.Instance)

        _applyColumnsHighlighting = GetType(GridControlColumnProviderBase).GetMethod("ApplyColumnsHighlighting", BindingFlags.NonPublic Or BindingFlags.Instance)
        _updateViewHighlightingTextInfo = GetType(GridControlColumnProviderBase).GetMethod("UpdateViewHighlightingText", BindingFlags.NonPublic Or BindingFlags.Instance)
    End Sub

    Public Function UpdateFilter(ByVal searchText As String, ByVal filterCondition As FilterCondition, ByVal filterCriteria As CriteriaOperator) As Boolean
        ' With no data control attached, nothing is stored and the result is False.
        If DataControlBase Is Nothing Then Return False
        _searchStringInfo.SetValue(Me, searchText)
        _filterConditionInfo.SetValue(Me, filterCondition)
        _filterCriteriaInfo.SetValue(Me, filterCriteria)
        UpdateColumns()
        ' True when the new filter leaves at least one visible row.
        Return DataControlBase.VisibleRowCount > 0
    End Function


    Public Sub UpdateColumns()
        ' UpdateGridFilterNew is called in any case, and it returns on its own when no data
        ' control is attached.
        If DataControlBase IsNot Nothing Then UpdateColumnNameCollection()
        UpdateGridFilterNew()

    End Sub


    Private Sub UpdateGridFilterNew(Optional ByVal force As Boolean = False)
        If DataControlBase Is Nothing Then Return
        Dim oldCriteria As Object = _oldFilterCriteriaInfo.GetValue(Me)
        Dim newCriteria As Object = _filterCriteriaInfo.GetValue(Me)
        ' When neither old nor new criteria exist and no force is requested, only the search
        ' control can have changed; this branch expects the data control to be a GridControl.
        If Not force AndAlso oldCriteria Is Nothing AndAlso newCriteria Is Nothing Then
            Dim searchControl As GridSearchControl = TryCast((TryCast(DataControlBase, DevExpress.Xpf.Grid.GridControl)).View.SearchControl, GridSearchControl)
            If searchControl Is Nothing Then Return
            ' With the same columns, the stored search string is kept in step with the search box
            ' text, and the code then goes on to filter and highlight.
            If GridColumnListParser.IsColumnsListsEquals(TryCast(_oldColumnsInfo.GetValue(Me), IList), Columns) Then
                ' Column search with same search string, but with some columns turned on/off
                Dim searchString As String = TryCast(_searchStringInfo.GetValue(Me), String)
                If (searchString Is Nothing) OrElse (searchString <> searchControl.SearchText) Then _searchStringInfo.SetValue(Me, searchControl.SearchText)
            ElseIf Not String.IsNullOrWhiteSpace(searchControl.SearchText) Then
                ' Column search leaves single column
                searchControl.UpdateColumnProvider()  ' Collapse search
                ' Returns without applying the extra filter or any highlighting.
                Return
            End If
        End If
        If force Then
            ' Clearing first means the next assignment starts from no extra filter, even when the
            ' criteria are unchanged.
            _extraFilterInfo.SetValue(DataControlBase, Nothing)
        End If
        ' ExtraFilter receives the new criteria only when AllowGridExtraFilter is set; otherwise
        ' it is cleared.
        _extraFilterInfo.SetValue(DataControlBase, If(AllowGridExtraFilter, newCriteria, Nothing))
        ' Highlight search result
        ApplyHighlightingNew()

    End Sub

    Private Sub ApplyHighlightingNew()
        ' The empty argument array invokes the parameterless base method.
        If AllowColumnsHighlighting Then _applyColumnsHighlighting.Invoke(Me, New Object(-1) {})
        ApplyTextHighlightingNew()
    End Sub

    Private Sub ApplyTextHighlightingNew()
        Dim allHighlighingProperties As Dictionary(Of ColumnBase, TextHighlightingProperties) = DirectCast(_allHighlighingPropertiesInfo.GetValue(Me), Dictionary(Of ColumnBase, TextHighlightingProperties))
        ' The dictionary is cleared before the checks below, so every early return leaves no stale
        ' per-column highlighting.
        allHighlighingProperties.Clear()
        If DataControlBase Is Nothing Then Return
        Dim searchString As String = TryCast(_searchStringFieldInfo.GetValue(Me), String)
        Dim oldString As Object = _oldSearchStringInfo.GetValue(Me)
        ' When both the current and the previous search strings are Nothing, there is nothing to
        ' highlight or to remove.
        If oldString Is Nothing AndAlso searchString Is Nothing Then Return
        Dim filterCondition As FilterCondition = CType(_filterConditionInfo.GetValue(Me), FilterCondition)
        Dim highlightings As List(Of FieldAndHighlightingString) = Nothing

        If AllowTextHighlighting Then
            ' Pairs every provider column's field name with the same search string; the list stays
            ' Nothing when text highlighting is off.
            highlightings = (From c As DevExpress.Data.IDataColumnInfo In CType(Columns, IEnumerable) Select New FieldAndHighlightingString(c.FieldName, searchString)).ToList()
        End If
        If highlightings Is Nothing OrElse highlightings.Count = 0 Then
            ' With an empty dictionary, this refresh removes existing text highlighting from the
            ' view.
            _updateViewHighlightingTextInfo.Invoke(Me, New Object(-1) {})
            Return
        End If
        For Each column As GridColumn In CType(DataControlBase, DevExpress.Xpf.Grid.GridControl).Columns
            ' Grid columns without a matching field name get no entry. Example: with provider
            ' fields Name and City and the search "ab", both columns get "ab" with the current
            ' filter condition.
            Dim h As FieldAndHighlightingString = (From s As FieldAndHighlightingString In highlightings Where s.Field = column.FieldName).FirstOrDefault()
            If h IsNot Nothing Then
                allHighlighingProperties.Add(column, New TextHighlightingProperties(h.HighlightingString, filterCondition))
            End If
        Next column
        ' Applies the rebuilt dictionary to the view.
        _updateViewHighlightingTextInfo.Invoke(Me, New Object(-1) {})
    End Sub


End Class
End Namespace
