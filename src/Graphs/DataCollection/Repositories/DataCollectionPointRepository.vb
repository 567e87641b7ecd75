' Reads stored measurements for one agent on one computer and turns each result row into an
' IDataCollectionPoint. GetDataCollectionPoints picks the SQL text for the period from the lookup
' table and runs it with agent and computer parameters over a connection from the injected
' factory. It hands each row of the first table to CreateDataPoint, which rebuilds a date from
' whatever columns that period's query returns. Database access errors are logged through _logger
' when it is set, then rethrown.
Imports EvvaLin.Interfaces
Imports EvvaLinCommon
Imports IxbeDor.Graphs.DataCollection.Models
Namespace Graphs.DataCollection.Repositories
    Public Class DataCollectionPointRepository
        Implements IDataCollectionPointRepository
        Public _logger As ILogger
        Private _connectionFactory As IEvvaLinConnectionFactory = Nothing
        Private _connectionSettings As IEvvaLinConnectionSettings = Nothing
        ''' <summary>
        ''' Today rows come straight from the raw table and are limited to events since the start of
        ''' yesterday (CURDATE() minus one day).
        ''' </summary>
        Private Const TODAY_SQL As String = "SELECT Value, EventDate FROM h_agentdata WHERE AgentId=@agentId AND ComputerId=@computerId AND eventDate >= CURDATE() - INTERVAL 1 DAY"
        Private Const DAILY_SQL As String = "SELECT VALUE, eventdate FROM `h_agentdatadaily` WHERE AgentId=@agentId AND computerid=@computerId UNION ALL SELECT AVG(h_ad.VALUE) AS VALUE,DATE(h_ad.EventDate) AS EventDate FROM h_AgentData h_ad WHERE AgentId=@agentid AND computerid=@computerId"
        ''' <summary>
        ''' The weekly, monthly and yearly selects return no date column. CreateDataPoint builds the
        ''' date from Week, Month and Year, so these column lists and its column names must stay in
        ''' step.
        ''' </summary>
        Private Const WEEKLY_SQL As String = "SELECT Value, Week, Year FROM h_agentdataweekly WHERE AgentId=@agentId AND ComputerId=@computerId"
        Private Const MONTHLY_SQL As String = "SELECT Value, Month, Year FROM h_agentdatamonthly WHERE AgentId=@agentId AND ComputerId=@computerId"
        Private Const YEARLY_SQL As String = "SELECT Value, Year FROM h_agentdatayearly WHERE AgentId=@agentId AND ComputerId=@computerId"

        ''' <summary>
        ''' Maps each period to its SQL. A period missing here is rejected with ArgumentException
        ''' before any connection is opened.
        ''' </summary>
        Private ReadOnly _sqlLookupTable As Dictionary(Of IDataCollectionPoint.Period, String) = New Dictionary(Of IDataCollectionPoint.Period, String) From {
            {IDataCollectionPoint.Period.Today, TODAY_SQL},
            {IDataCollectionPoint.Period.Daily, DAILY_SQL},
            {IDataCollectionPoint.Period.Weekly, WEEKLY_SQL},
            {IDataCollectionPoint.Period.Monthly, MONTHLY_SQL},
            {IDataCollectionPoint.Period.Yearly, YEARLY_SQL}
        }

        Public Sub New(connectionFactory As IEvvaLinConnectionFactory, connectionSettings As IEvvaLinConnectionSettings)
            ' Both dependencies are required because every query opens a connection from this
            ' factory with these settings.
            If connectionFactory Is Nothing Then Throw New ArgumentNullException("connectionFactory")
            If connectionSettings Is Nothing Then Throw New ArgumentNullException("connectionSettings")

            _connectionFactory = connectionFactory
            _connectionSettings = connectionSettings
        End Sub

        Public Function GetDataCollectionPoints(computerId As Int32, agentId As Int32, period As IDataCollectionPoint.Period) As IEnumerable(Of IDataCollectionPoint) Implements IDataCollectionPointRepository.GetDataCollectionPoints
            Dim sql As String = Nothing
            If Not _sqlLookupTable.TryGetValue(period, sql) Then
                Throw New ArgumentException("Invalid period")
            End If
            Dim points As List(Of IDataCollectionPoint) = New List(Of IDataCollectionPoint)
            ' The ids go in as strings in named parameters rather than being spliced into the SQL
            ' text. The names must match the @ placeholders in each lookup query.
            Dim parameters As IList(Of IQueryParameter) = New List(Of IQueryParameter) From {
                New QueryParameter("@agentId", agentId.ToString()),
                New QueryParameter("@computerId", computerId.ToString())
            }

            Try

                Using connection = _connectionFactory.CreateConnection(_connectionSettings)
                    Using dataset = connection.ExecuteQuery(CreateParameterizedQuery(sql, parameters))
                        ' A missing dataset, or one with no tables, yields an empty list.
                        ' Returning inside the Using blocks still disposes the dataset and the
                        ' connection.
                        If dataset Is Nothing OrElse dataset.Tables.Count <= 0 Then
                            Return points
                        Else

                            ' Only the first table is read. If CreateDataPoint rejects a row it
                            ' throws ArgumentException, which is not caught here and so leaves the
                            ' method without being logged.
                            For Each row As DataRow In dataset.Tables.Item(0).Rows
                                points.Add(CreateDataPoint(row, period))
                            Next
                        End If
                    End Using

                End Using

            Catch ex As DatabaseAccessException
                If _logger IsNot Nothing Then
                    LogFullException(_logger, String.Format("Error getting data collection points for agentId {0} on computer {1} for period {2}", agentId, computerId, period), ex)
                End If
                ' A bare Throw rethrows the same exception object, so the caller still gets its
                ' original stack trace after logging.
                Throw
            End Try

            ' Outside Today, a single point or none comes back as an empty list, so callers see
            ' either zero points or at least two.
            If period <> IDataCollectionPoint.Period.Today AndAlso points.Count < 2 Then
                Return New List(Of IDataCollectionPoint)
            End If

            Return points
        End Function

        ''' <summary>
        ''' Logs the message, then the exception's own message, then each nested InnerException
        ''' message from outermost to innermost, all at error level. The stack trace goes out at
        ''' debug level.
        ''' </summary>
        Private Sub LogFullException(logger As EvvaLin.Interfaces.ILogger, message As String, ex As Exception)
            logger.[Error](message)
            logger.[Error](ex.Message)

            Dim inner As Exception = ex.InnerException
            Do While Not (inner Is Nothing)
                logger.[Error](inner.Message)
                inner = inner.InnerException
            Loop

            logger.Debug(ex.StackTrace.ToString())
        End Sub

        ''' <summary>
        ''' A Nothing parameter list is replaced by an empty list, so the returned query's
        ''' Parameters is never Nothing.
        ''' </summary>
        Private Shared Function CreateParameterizedQuery(query As String, Optional parameters As IList(Of IQueryParameter) = Nothing) As ParameterizedQuery
            Dim safeParams As IList(Of IQueryParameter) = New List(Of IQueryParameter)
            If parameters IsNot Nothing Then

                safeParams = parameters
            End If

            Return New ParameterizedQuery With {
                .Query = query,
                .Parameters = safeParams
            }
        End Function

        Private Shared Function CreateDataPoint(row As DataRow, period As IDataCollectionPoint.Period) As IDataCollectionPoint
            If row Is Nothing Then Throw New ArgumentNullException("row")

            ' MinValue doubles as the not-set marker checked after the Select.
            Dim value As Decimal = 0
            Dim eventDate As DateTime = DateTime.MinValue

            Try

                ' Any conversion failure, such as a DBNull Value, is rethrown as ArgumentException
                ' with the original exception kept as the inner one.
                value = CType(row("Value"), Decimal)
            Catch ex As Exception
                Throw New ArgumentException("Invalid value", ex)
            End Try

            Select Case period

                Case IDataCollectionPoint.Period.Today, IDataCollectionPoint.Period.Daily

                    Try

                        eventDate = CType(row("EventDate"), DateTime)
                    Catch ex As Exception
                        Throw New ArgumentException("Invalid EventDate", ex)
                    End Try

                Case IDataCollectionPoint.Period.Weekly

                    Try

                        ' The date counts whole weeks from 1 January: week N becomes day N*7 of
                        ' the year. Week 3 gives 1 January plus 20 days, the 21st, and week 0
                        ' gives 31 December of the year before.
                        eventDate = New DateTime(CType(row("Year"), Int32), 1, 1)
                        eventDate = eventDate.AddDays((CType(row("Week"), Int32) * 7) - 1)
                    Catch ex As Exception
                        Throw New ArgumentException("Invalid Year or Week", ex)
                    End Try

                Case IDataCollectionPoint.Period.Monthly

                    Try

                        ' Year must be 1 to 9999 and Month 1 to 12, otherwise the DateTime
                        ' constructor throws and the row is reported as invalid.
                        eventDate = New DateTime(CType(row("Year"), Int32), CType(row("Month"), Int32), 1)
                    Catch ex As Exception
                        Throw New ArgumentException("Invalid Year or Month", ex)
                    End Try

                Case IDataCollectionPoint.Period.Yearly

                    Try

                        eventDate = New DateTime(CType(row("Year"), Int32), 1, 1)
                    Catch ex As Exception
                        Throw New ArgumentException("Invalid Year", ex)
                    End Try

            End Select

            ' This is reached still holding MinValue when the period matches no Case above. A
            ' computed date that equals DateTime.MinValue is rejected the same way.
            If eventDate = DateTime.MinValue Then Throw New ArgumentException("Invalid period")
            Return DataCollectionPoint.Create(eventDate, value)
        End Function
    End Class
End Namespace
