Imports BELNOVIK.Core.Data
Imports BELNOVIK.Core.Data.Mappers

Namespace Global.GARROLIX.Instruction.Services
    ''' <summary>
    ''' Reads courses from the directory store.
    ''' </summary>
    Public Class CourseService
        ''' <summary>
        ''' Each service makes its own DaoDirectory.
        ''' </summary>
        Private dao As DBDao = New GARROLIX.Directory.Data.DaoDirectory()
        ''' <summary>
        ''' GetList asks this factory for the mapper it uses to turn each row into a Course.
        ''' </summary>
        Private ReadOnly MapperFactory As IDataMapperFactory = New GARROLIX.Directory.DataMappers.DirectoryMapperFactory()

        ''' <summary>
        ''' The courses that the account teaches, by course id.
        ''' </summary>
        Public Function GetByInstructor(sAMAccountName As String) As IList(Of Course)
            ' Joins courses to the account through courseInstructors and AD.users; an unknown
            ' account, or one linked to no course, gives an empty list, and courses.* hands the
            ' mapper every column of courses.
            Dim cmd As IDbCommand = dao.GetDbCommand("SELECT courses.* FROM [Instruction].[courses] AS courses
                        INNER JOIN [Instruction].[courseInstructors] AS instructors ON courses.courseID = instructors.courseID
                        INNER JOIN AD.users AS users ON instructors.userID = users.userID
                        WHERE users.sAMAccountName=@sAMAccountName ORDER BY courses.courseID;")
            cmd.Parameters.Add(dao.CreateParameter("@sAMAccountName", sAMAccountName, 255, False))
            Return dao.GetList(Of Course)(cmd, MapperFactory)
        End Function
    End Class
End Namespace
