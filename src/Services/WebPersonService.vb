' Assembles and saves the editable web profile of a person. GetPersonDTO reads the enabled person
' from the edit view, then fills in affiliations, web links and course links through their
' services. Save sends each of those parts, and then the profile fields, back through the same
' services in turn. The Imports brings in the instruction services used for course links.
Imports GARROLIX.Instruction.Services

Namespace Services
    Public Class WebPersonService

#Region " Fields "

        Private dao As BELNOVIK.Core.Data.DBDao
        Private m_webaff_svc As New WebAffiliationService
        Private m_weblink_svc As New WebLinkService
        Private m_instr_svc As New InstructorCourseLinkService()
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
        Public Function GetPersonDTO(ByVal userID As Integer) As DTO.WebPersonPersistDTO
            Dim sql As String = "SELECT * FROM Directory.[vwPeople_edit] WHERE isEnabled=1 AND userID=@userID;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            command.Parameters.Add(dao.CreateParameter("@userID", userID))
            Dim person As DTO.WebPersonPersistDTO = dao.GetSingle(Of Directory.DTO.WebPersonPersistDTO)(command, MapperFactory)
            ' Each collection comes from a separate query keyed by the same userID, run after the
            ' base row has been mapped.
            person.Affiliations = m_webaff_svc.GetByPersonDTO(userID)
            person.WebLinks = m_weblink_svc.GetByPersonDTO(userID)
            person.courses = m_instr_svc.GetCourseLinks(userID)

            Return person
        End Function

        Public Sub Save(person As DTO.WebPersonPersistDTO)
            ' Each part is wrapped together with the person before saving, so every service
            ' receives the owner along with the items.
            m_webaff_svc.Save(New WebAffiliationPersistCollection(person, person.Affiliations))
            m_weblink_svc.Save(New WebLinkPersistCollection(person, person.WebLinks))
            m_instr_svc.Save(New Instruction.InstructorCourseLinkDTO(person))
            ' The profile fields are saved last, after the affiliations, links and courses.
            m_webprofile_svc.Save(New Directory.WebProfilePersistDTO(person))
        End Sub

#End Region

    End Class

End Namespace
