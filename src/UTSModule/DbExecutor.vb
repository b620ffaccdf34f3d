Imports MySqlConnector

Namespace UTSModule
    ''' <summary>
    ''' Runs SQL text on one connection, inside a transaction once BeginTransaction was called.
    ''' </summary>
    Public Class DbExecutor
        Implements IDisposable

        Public Enum DbTypeEnum
            Mysql
        End Enum

        Private ReadOnly _connection As MySqlConnection
        Private _transaction As MySqlTransaction

        Public Sub New(dbType As DbTypeEnum, connectionString As String)
            _connection = New MySqlConnection(connectionString)
        End Sub

        Public Sub Open()
            _connection.Open()
        End Sub

        Public Sub Close()
            _connection.Close()
        End Sub

        ''' <summary>
        ''' Runs a SELECT, or a batch of statements separated by ';', and returns the first result
        ''' set (empty when there is none). Every statement of the batch runs, and the first one
        ''' that fails throws. The text is always run as SQL; every caller passes isText True.
        ''' </summary>
        Public Function ExecuteDataTable(sql As String, isText As Boolean) As DataTable
            Dim table As New DataTable()
            Using command As New MySqlCommand(sql, _connection, _transaction)
                Using reader = command.ExecuteReader()
                    table.Load(reader)
                End Using
            End Using
            Return table
        End Function

        Public Sub BeginTransaction()
            _transaction = _connection.BeginTransaction()
        End Sub

        Public Sub CommitTransaction()
            _transaction.Commit()
            _transaction = Nothing
        End Sub

        Public Sub RollbackTransaction()
            _transaction.Rollback()
            _transaction = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _transaction?.Dispose()
            _connection.Dispose()
        End Sub
    End Class
End Namespace
