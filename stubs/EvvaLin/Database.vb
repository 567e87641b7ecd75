' Replacement for the database access of the maker's EvvaLin.Interfaces assembly, which is not
' served: connection settings, queries with parameters, and a connection factory that runs them on
' MySQL or MariaDB through MySqlConnector.
Imports System.Data
Imports MySqlConnector

Namespace EvvaLin.Interfaces
    ''' <summary>
    ''' Where and as whom to connect. The host hands these in.
    ''' </summary>
    Public Interface IEvvaLinConnectionSettings
        ''' <summary>
        ''' Server, port, database, user and password, in MySqlConnector's connection string form.
        ''' </summary>
        ReadOnly Property ConnectionString As String
    End Interface

    Public Interface IQueryParameter
        ReadOnly Property Name As String
        ReadOnly Property Value As Object
    End Interface

    Public Class QueryParameter
        Implements IQueryParameter

        Public Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub

        Public ReadOnly Property Name As String Implements IQueryParameter.Name
        Public ReadOnly Property Value As Object Implements IQueryParameter.Value
    End Class

    ''' <summary>
    ''' SQL text and the values bound to its @-named parameters.
    ''' </summary>
    Public Class ParameterizedQuery
        Public Property Query As String
        Public Property Parameters As IList(Of IQueryParameter) = New List(Of IQueryParameter)
    End Class

    ''' <summary>
    ''' A database call failed; the driver's error is the inner exception.
    ''' </summary>
    Public Class DatabaseAccessException
        Inherits Exception

        Public Sub New(message As String, innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

    Public Interface IEvvaLinConnection
        Inherits IDisposable

        ''' <summary>
        ''' Runs the query with its parameters bound and returns every result set, one table each.
        ''' </summary>
        Function ExecuteQuery(query As ParameterizedQuery) As DataSet
    End Interface

    Public Interface IEvvaLinConnectionFactory
        Function CreateConnection(settings As IEvvaLinConnectionSettings) As IEvvaLinConnection
    End Interface

    ''' <summary>
    ''' Makes connections to the server the settings name.
    ''' </summary>
    Public Class EvvaLinConnectionFactory
        Implements IEvvaLinConnectionFactory

        Public Function CreateConnection(settings As IEvvaLinConnectionSettings) As IEvvaLinConnection Implements IEvvaLinConnectionFactory.CreateConnection
            Return New EvvaLinConnection(New MySqlConnection(settings.ConnectionString))
        End Function
    End Class

    Public Class EvvaLinConnection
        Implements IEvvaLinConnection

        Private ReadOnly _connection As MySqlConnection

        Friend Sub New(connection As MySqlConnection)
            _connection = connection
        End Sub

        Public Function ExecuteQuery(query As ParameterizedQuery) As DataSet Implements IEvvaLinConnection.ExecuteQuery
            Try
                ' The adapter opens the connection for the query and closes it again.
                Using command As New MySqlCommand(query.Query, _connection)
                    For Each parameter In query.Parameters
                        command.Parameters.AddWithValue(parameter.Name, parameter.Value)
                    Next
                    Dim result As New DataSet
                    Using adapter As New MySqlDataAdapter(command)
                        adapter.Fill(result)
                    End Using
                    Return result
                End Using
            Catch ex As MySqlException
                Throw New DatabaseAccessException(ex.Message, ex)
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _connection.Dispose()
        End Sub
    End Class
End Namespace
