' Contract for loading data collection points synchronously for one computer id and agent id over
' a chosen period.
Imports IxbeDor.Graphs.DataCollection.Models

Namespace Graphs.DataCollection.Repositories
    Public Interface IDataCollectionPointRepository
        Function GetDataCollectionPoints(ByVal computerId As Integer, ByVal agentId As Integer, ByVal period As IDataCollectionPoint.Period) As IEnumerable(Of IDataCollectionPoint)
    End Interface
End Namespace
