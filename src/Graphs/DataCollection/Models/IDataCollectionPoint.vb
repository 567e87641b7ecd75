' Contracts for data collection points. A holder has a name and state flags and fetches its points
' asynchronously for a chosen period. Each point is a date paired with a decimal value.
Namespace Graphs.DataCollection.Models
    Public Interface IDataCollectionPointHolder
        ReadOnly Property Name As String
        ReadOnly Property IsCollectingData As Boolean
        ReadOnly Property IsInstalling As Boolean

        Function GetDataCollectionPointsAsync(ByVal period As IDataCollectionPoint.Period) As Task(Of IEnumerable(Of IDataCollectionPoint))
    End Interface

    Public Interface IDataCollectionPoint
        ReadOnly Property EventDate As DateTime
        ReadOnly Property Value As Decimal

        Enum Period
            Today
            Daily
            Weekly
            Monthly
            Yearly
        End Enum
    End Interface
End Namespace
