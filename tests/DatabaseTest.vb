Imports System.IO
Imports Mono.Data.Sqlite

''' <summary>
''' Each test gets its own database, made from src/App_Data/directory.sql in the App_Data folder of
''' a temp root, which the connection strings' |DataDirectory| points at.
''' </summary>
Public MustInherit Class DatabaseTest
    Implements IDisposable

    Protected ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "directory-test-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_folder As String = Path.Combine(Root, "App_Data")

    Protected Sub New()
        IO.Directory.CreateDirectory(m_folder)
        AppDomain.CurrentDomain.SetData("DataDirectory", m_folder)
        Exec(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "directory.sql")))
    End Sub

    ''' <summary>
    ''' Runs SQL on the test's database; the parameters are @p0, @p1, ... in order.
    ''' </summary>
    Protected Function Exec(sql As String, ParamArray values() As Object) As Object
        Using connection As New SqliteConnection("Data Source=" & Path.Combine(m_folder, "directory.db"))
            connection.Open()
            Using command As New SqliteCommand(sql, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.Add(New SqliteParameter("@p" & i, values(i)))
                Next
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(Root, True)
    End Sub
End Class
