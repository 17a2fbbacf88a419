Imports BELNOVIK.Core.Data

Namespace Global.GARROLIX.Instruction.Services
    ''' <summary>
    ''' Reads and saves the ids of the courses that a person teaches.
    ''' </summary>
    Public Class InstructorCourseLinkService
        Private dao As DBDao = New GARROLIX.Directory.Data.DaoDirectory()
        Private ReadOnly Persister As New Persistence.InstructorCourseLinkPersister()

        Public Sub Save(ByVal links As InstructorCourseLinkDTO)
            Persister.Save(links)
        End Sub

        ''' <summary>
        ''' Reads the ids straight from courseInstructors in ascending order, opening and closing
        ''' the connection itself; a person with no links gets an empty list, never Nothing.
        ''' </summary>
        Public Function GetCourseLinks(ByVal userID As Integer) As IList(Of Integer)
            Dim cmd As IDbCommand = dao.GetDbCommand("SELECT courseID FROM [Instruction].[courseInstructors] WHERE userID=@userID ORDER BY courseID;")
            cmd.Parameters.Add(dao.CreateParameter("@userID", userID))
            Dim courses As New List(Of Integer)
            cmd.Connection.Open()
            Try
                Using reader As IDataReader = cmd.ExecuteReader
                    ' The ordinal is found once, before the loop, and every courseID is read as a
                    ' 32-bit integer.
                    Dim ordCourse As Integer = reader.GetOrdinal("courseID")
                    Do While reader.Read
                        courses.Add(reader.GetInt32(ordCourse))
                    Loop
                End Using
            Finally
                ' The Finally block closes the connection even when the query or a read throws.
                cmd.Connection.Close()
            End Try
            Return courses
        End Function
    End Class
End Namespace
