' Reads web groups from Directory.web_groups: the active ones, one by ID, or the group of a given
' account. Each lookup is one query mapped through the factory that the constructor creates.
Imports System.Data
Imports GARROLIX.Directory.Data
Imports GARROLIX.Directory.Persistence
Imports BELNOVIK.Core.Data
Imports BELNOVIK.Core.Data.Mappers
Imports GARROLIX.Directory.DataMappers

Namespace Services
Public Class WebGroupService
    Private ReadOnly Persister As WebGroupDTOPersister = Nothing
    Private ReadOnly MapperFactory As IDataMapperFactory = Nothing
    Private dao As DBDao = New DaoDirectory()

    Public Sub New()
        Persister = New WebGroupDTOPersister()
        MapperFactory = New DirectoryMapperFactory()
    End Sub

    Public Function GetActive() As IList(Of WebGroup)
        ' Only active groups are returned, sorted by sortIndex.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM [Directory].[web_groups] WHERE isActive=1 ORDER BY sortIndex;")
        Return dao.GetList(Of WebGroup)(cmd, MapperFactory)
    End Function

    Public Function GetGroup(groupID As Integer) As WebGroup
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM [Directory].[web_groups] WHERE groupID=@groupID;")
        cmd.Parameters.Add(dao.CreateParameter("@groupID", groupID))
        Return dao.GetSingle(Of WebGroup)(cmd, MapperFactory)
    End Function

    Public Function GetGroupByPerson(sAMAccountName As String) As WebGroup
        ' The group is found through the person's Directory.profiles.web_groupID, matched in
        ' AD.users by account name. Because both joins are INNER, an account with no profile or no
        ' matching group returns no row.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT grp.* FROM [Directory].[web_groups] AS grp 
	                    INNER JOIN [Directory].profiles AS dir_profile ON grp.groupID = dir_profile.web_groupID
	                    INNER JOIN AD.users AS users ON dir_profile.userID = users.userID
	                    WHERE users.sAMAccountName = @sAMAccountName;")
        cmd.Parameters.Add(dao.CreateParameter("@sAMAccountName", sAMAccountName, 255, False))
        Return dao.GetSingle(Of WebGroup)(cmd, MapperFactory)
    End Function
End Class
End Namespace
