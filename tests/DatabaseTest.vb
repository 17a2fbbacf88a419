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

    ''' <summary>
    ''' An AD.users row: display name "First Last", mail account@example.edu.
    ''' </summary>
    Protected Sub AddPerson(userID As Integer, account As String, lastName As String, firstName As String, Optional enabled As Boolean = True, Optional web As Boolean = True, Optional kiosk As Boolean = True)
        Exec("INSERT INTO [AD.users] (userID, sAMAccountName, lastName, firstName, displayName, mail, isEnabled, showOnGARROLIXWeb, showOnKiosk) VALUES (@p0, @p1, @p2, @p3, @p3 || ' ' || @p2, @p1 || '@example.edu', @p4, @p5, @p6)",
             userID, account, lastName, firstName, enabled, web, kiosk)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(Root, True)
    End Sub
End Class
