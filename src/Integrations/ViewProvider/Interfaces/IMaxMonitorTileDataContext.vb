' Contract for a maximized monitor tile data context that refreshes for a computer under a filter
' and asynchronously counts the items for each filter.
Imports System.Threading.Tasks

Namespace Integrations.ViewProvider.Interfaces
    Public Interface IMaxMonitorTileDataContext
        Enum MonitorTileFilters
            ''' <summary>
            ''' Has no explicit value and comes first, so All is zero.
            ''' </summary>
            All
            Success = 4
            Warning = 2
            Failed = 1
            Installing = 3
            DataCollectionOnly = 5
        End Enum

        Function UpdateAsync(ByVal computerId As Integer, ByVal filter As MonitorTileFilters) As Task
        Function GetFilterCountAsync(ByVal computerId As Integer, ByVal status As MonitorTileFilters) As Task(Of Integer)
    End Interface
End Namespace
