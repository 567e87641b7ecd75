' Holds one timestamp and one decimal value, exposed through IDataCollectionPoint. The constructor
' is private, so the shared Create factory is the only way to get an instance, and it returns the
' object typed as the interface. Nothing writes the fields after construction, so a point never
' changes once made.
Namespace Graphs.DataCollection.Models
    Public Class DataCollectionPoint
        Implements IDataCollectionPoint

        Private _eventDate As DateTime
        Private _value As Decimal

        Private Sub New(eventDate As DateTime, value As Decimal)
            _eventDate = eventDate
            _value = value
        End Sub

        ReadOnly Property EventDate As DateTime Implements IDataCollectionPoint.EventDate
            Get
                Return _eventDate
            End Get
        End Property

        ReadOnly Property Value As Decimal Implements IDataCollectionPoint.Value
            Get
                Return _value
            End Get
        End Property

        Public Shared Function Create(eventDate As DateTime, value As Decimal) As IDataCollectionPoint
            Return New DataCollectionPoint(eventDate, value)
        End Function
    End Class
End Namespace
