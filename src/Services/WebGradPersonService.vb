' Loads and saves a graduate person for web editing. GetPersonDTO reads one enabled person from
' the graduate edit view. Save builds a grad profile object and a web profile object from that DTO
' and has each one saved by its own service, the grad profile first. JobMarketByDegree lists
' enabled graduates of one degree whose jobmarket_approval is 3, ordered by last and first name.
Namespace Services
    Public Class WebGradPersonService

#Region " Fields "

        Private dao As BELNOVIK.Core.Data.DBDao
        ''' <summary>
        ''' Created with the instance and reused by every call to Save.
        ''' </summary>
        Private m_gradprofile_svc As New WebGradProfileService()
        Private m_webprofile_svc As New WebProfileService
        'Service commands and mapper factory
        Public ReadOnly MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory

#End Region

#Region " Constructor "

        Public Sub New()
            dao = New Data.DaoDirectory

            'Use this for simple queries and updates
            MapperFactory = New DataMappers.DirectoryMapperFactory
        End Sub

#End Region

#Region " Methods: Get "

        ''' <summary>
        ''' Gets a web-based person
        ''' </summary>
        Public Function GetPersonDTO(ByVal userID As Integer) As DTO.WebGradPersonPersistDTO
            Dim sql As String = "SELECT * FROM Directory.[vwGradPeople_edit] WHERE isEnabled=1 AND userID=@userID;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            command.Parameters.Add(dao.CreateParameter("@userID", userID))
            ' Only enabled users are matched. A user who is disabled or not in the view produces
            ' no row, and the method returns whatever GetSingle gives for that case.
            Return dao.GetSingle(Of Directory.DTO.WebGradPersonPersistDTO)(command, MapperFactory)
        End Function

        Public Sub Save(person As DTO.WebGradPersonPersistDTO)
            m_gradprofile_svc.Save(New Directory.WebGradProfilePersistDTO(person))
            m_webprofile_svc.Save(New Directory.WebProfilePersistDTO(person))
        End Sub

        Public Function JobMarketByDegree(ByVal degreeID As Short) As IList(Of DTO.WebGradPerson)
            ' Rows are ordered by lastName and then firstName, so people with the same name keep
            ' no guaranteed order among themselves.
            Dim sql As String = "SELECT * FROM Directory.[vwGradPeople] WHERE isEnabled=1 AND [jobmarket_approval]=3 AND degreeID=@degreeID ORDER BY lastName, firstName;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            command.Parameters.Add(dao.CreateParameter("@degreeID", degreeID))
            Return dao.GetList(Of DTO.WebGradPerson)(command, MapperFactory)
        End Function

#End Region

    End Class

End Namespace
