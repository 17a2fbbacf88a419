' Builds a person's web detail by account name. GetDetail covers people whose
' Directory.profiles.web_groupID is not 4; it reads profile fields and then adds the person's
' courses and links from two other services. GetGradDetail covers web_groupID 4 and adds fields
' from WIP.grad_profiles and the degree description.
Imports System.Data
Imports GARROLIX.Directory.Data
Imports BELNOVIK.Core.Data
Imports BELNOVIK.Core.Data.Mappers
Imports GARROLIX.Directory.DataMappers

Namespace Services
Public Class WebInformationService
    Private ReadOnly MapperFactory As IDataMapperFactory = New DirectoryMapperFactory()
    Private dao As DBDao = New DaoDirectory()
    Private courseService As New GARROLIX.Instruction.Services.CourseService()
    Private linkService As New GARROLIX.Directory.Services.WebLinkService()

    Public Function GetDetail(sAMAccountName As String) As WebInformationDetail
        ' hasCV is cast to bit so the mapper gets a Boolean-compatible column; a missing
        ' WIP.profiles row gives 0. The WHERE test on dir_profile.web_groupID drops people with no
        ' Directory.profiles row, because a NULL never satisfies "<> 4".
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT CAST(CASE WHEN cv IS NULL THEN 0 ELSE 1 END AS bit) AS hasCV, users.userID, wip.personalWeb, wip.education, wip.google_scholar 
	                FROM AD.users AS users 
	                LEFT OUTER JOIN WIP.profiles AS wip ON wip.userID=users.userID 
	                LEFT OUTER JOIN Directory.profiles AS dir_profile ON dir_profile.userID = users.userID
	                WHERE sAMAccountName=@sAMAccountName AND dir_profile.web_groupID <> 4;")
        cmd.Parameters.Add(dao.CreateParameter("@sAMAccountName", sAMAccountName, 255, False))
        Dim info As WebInformationDetail = dao.GetSingle(Of WebInformationDetail)(cmd, MapperFactory)
        ' Courses and links are fetched by the same account name in separate queries, after the
        ' main row has been mapped.
        info.Courses = courseService.GetByInstructor(sAMAccountName)
        info.Links = linkService.GetByUser(sAMAccountName)
        Return info
    End Function

    Public Function GetGradDetail(sAMAccountName As String) As WebInformationGradDetail
        ' The degree text comes through the degrees join, aliased as [degree]. Because this query
        ' requires web_groupID = 4 and GetDetail requires <> 4, a person with a profile matches
        ' exactly one of the two.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT CAST(CASE WHEN cv IS NULL THEN 0 ELSE 1 END AS bit) AS hasCV, users.userID, wip.personalWeb, wip.education, 
                            grad_profile.list_jobmarket, grad_profile.advisors, [degrees].descr AS [degree], grad_profile.jobmarket_paper_title, grad_profile.jobmarket_paper_link
	                        FROM AD.users AS users 
	                        LEFT OUTER JOIN  WIP.profiles AS wip ON wip.userID=users.userID 
	                        LEFT OUTER JOIN WIP.grad_profiles AS grad_profile ON users.userID = grad_profile.userID
	                        LEFT OUTER JOIN WIP.[degrees] AS [degrees] ON grad_profile.degreeID = [degrees].degreeID
                            LEFT OUTER JOIN Directory.profiles AS dir_profile ON dir_profile.userID = users.userID
	                        WHERE sAMAccountName=@sAMAccountName AND dir_profile.web_groupID = 4;")
        cmd.Parameters.Add(dao.CreateParameter("@sAMAccountName", sAMAccountName, 255, False))
        Return dao.GetSingle(Of WebInformationGradDetail)(cmd, MapperFactory)
    End Function
End Class
End Namespace
