' Stand-in for BELNOVIK.Core.Data: DBDao and SqlDao. The SqlDao runs the project's SQL Server
' statements on SQLite (Mono.Data.Sqlite), opened with the SqlConnection's connection string.
Imports System.Data
Imports BELNOVIK.Core.Data.Mappers
Imports Mono.Data.Sqlite

Namespace Data

    ''' <summary>
    ''' Runs commands and maps their rows. Each method opens the command's connection when it is
    ''' closed and closes it again afterwards.
    ''' </summary>
    Public MustInherit Class DBDao

        Public MustOverride Function GetDbCommand(ByVal sql As String) As IDbCommand
        Public MustOverride Function CreateParameter(ByVal name As String, ByVal value As Object) As IDbDataParameter
        Public MustOverride Function CreateParameter(ByVal name As String, ByVal value As Object, ByVal size As Integer, ByVal isNullable As Boolean) As IDbDataParameter
        Public MustOverride Function CreateNullParameter(ByVal name As String, ByVal type As DbType) As IDbDataParameter

        Public Function ExecuteNonQuery(ByVal command As IDbCommand) As Integer
            Return Run(command, Function() command.ExecuteNonQuery())
        End Function

        Public Function ExecuteScalar(ByVal command As IDbCommand) As Object
            Return Run(command, Function() command.ExecuteScalar())
        End Function

        ''' <summary>
        ''' The first row mapped by the factory's mapper for T, or Nothing when there is no row.
        ''' </summary>
        Public Function GetSingle(Of T)(ByVal command As IDbCommand, ByVal factory As IDataMapperFactory) As T
            Dim list As IList(Of T) = GetList(Of T)(command, factory, 1)
            Return If(list.Count = 0, Nothing, list(0))
        End Function

        Public Function GetList(Of T)(ByVal command As IDbCommand, ByVal factory As IDataMapperFactory) As IList(Of T)
            Return GetList(Of T)(command, factory, Integer.MaxValue)
        End Function

        Private Function GetList(Of T)(ByVal command As IDbCommand, ByVal factory As IDataMapperFactory, ByVal maxRows As Integer) As IList(Of T)
            Return Run(command,
                Function()
                    Dim mapper As IDataMapper = factory.GetMapper(GetType(T))
                    Dim list As New List(Of T)
                    Using reader As IDataReader = command.ExecuteReader()
                        While list.Count < maxRows AndAlso reader.Read()
                            list.Add(CType(mapper.Map(reader), T))
                        End While
                    End Using
                    Return list
                End Function)
        End Function

        Private Shared Function Run(Of TResult)(ByVal command As IDbCommand, ByVal work As Func(Of TResult)) As TResult
            Dim opened As Boolean = command.Connection.State <> ConnectionState.Open
            If opened Then command.Connection.Open()
            Try
                Return work()
            Finally
                If opened Then command.Connection.Close()
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Each command gets its own connection to the database that the SqlConnection's connection
    ''' string names; "Data Source=|DataDirectory|x.db" is read the same way by both.
    ''' </summary>
    Public Class SqlDao
        Inherits DBDao

        Private ReadOnly m_connectionString As String

        Public Sub New(ByVal connection As System.Data.SqlClient.SqlConnection)
            m_connectionString = connection.ConnectionString
        End Sub

        Public Overrides Function GetDbCommand(ByVal sql As String) As IDbCommand
            Return New TSqlCommand(New SqliteCommand(sql, New SqliteConnection(m_connectionString)))
        End Function

        Public Overrides Function CreateParameter(ByVal name As String, ByVal value As Object) As IDbDataParameter
            Return New SqliteParameter(name, If(value, DBNull.Value))
        End Function

        Public Overrides Function CreateParameter(ByVal name As String, ByVal value As Object, ByVal size As Integer, ByVal isNullable As Boolean) As IDbDataParameter
            Dim parameter As SqliteParameter = CreateParameter(name, value)
            parameter.Size = size
            parameter.IsNullable = isNullable
            Return parameter
        End Function

        Public Overrides Function CreateNullParameter(ByVal name As String, ByVal type As DbType) As IDbDataParameter
            Return New SqliteParameter(name, type) With {.Value = DBNull.Value}
        End Function

    End Class

End Namespace
