Imports BELNOVIK.Core.Data

Namespace Global.GARROLIX.Instruction.Persistence
    Friend Class InstructorCourseLinkPersister
        Private dao As DBDao = New GARROLIX.Directory.Data.DaoDirectory()

        ''' <summary>
        ''' Makes [Instruction].[courseInstructors] for links.UserID equal to links.Courses: the
        ''' person's links are deleted, then one row per course id is inserted.
        ''' </summary>
        Public Sub Save(ByVal links As InstructorCourseLinkDTO)
            ' The text starts empty and is set just before execution, once the DELETE and any
            ' INSERT are joined.
            Dim command As IDbCommand = dao.GetDbCommand("")
            Dim sql As String = "DELETE FROM [Instruction].[courseInstructors] WHERE userID=@userID;"
            ' With no course ids only the DELETE runs, which removes all of the person's links.
            If links.Courses.Count > 0 Then
                Dim rows As New List(Of String)
                For i As Integer = 0 To links.Courses.Count - 1
                    ' Each id gets a numbered parameter: Courses = {12, 40} gives (@userID,
                    ' @courseID0),(@userID, @courseID1); a repeated id repeats its row.
                    rows.Add(String.Format("(@userID, @courseID{0})", i))
                    command.Parameters.Add(dao.CreateParameter(String.Format("@courseID{0}", i), links.Courses(i)))
                Next
                sql &= "INSERT INTO [Instruction].[courseInstructors] (userID, courseID) VALUES " & String.Join(",", rows) & ";"
            End If
            ' @userID is added once and serves the DELETE and every inserted row.
            command.Parameters.Add(dao.CreateParameter("@userID", links.UserID))
            command.CommandText = sql
            dao.ExecuteNonQuery(command)
        End Sub
    End Class
End Namespace
