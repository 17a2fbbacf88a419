' Reads and saves WIP.links rows. GetDTO fetches one link by its linkID, GetByUser fetches a
' person's links by account name, and GetByPersonDTO fetches them by userID as persist DTOs. Save
' passes a collection to the persister created in the constructor.
Imports System.Data
Imports GARROLIX.Directory.Data
Imports GARROLIX.Directory.Persistence
Imports BELNOVIK.Core.Data
Imports BELNOVIK.Core.Data.Mappers
Imports GARROLIX.Directory.DataMappers

Namespace Services
Public Class WebLinkService
    Private ReadOnly Persister As WebLinkDTOPersister = Nothing
    Private ReadOnly MapperFactory As IDataMapperFactory = Nothing
    Private dao As DBDao = New DaoDirectory()

    Public Sub New()
        Persister = New WebLinkDTOPersister()
        MapperFactory = New DirectoryMapperFactory()
    End Sub

    Public Sub Save(ByRef coll As WebLinkPersistCollection)
        Persister.Save(coll)
    End Sub

    Public Function GetDTO(uniqueID As Integer) As WebLinkDTO
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM [WIP].[links] WHERE linkID=@uniqueID;")
        ' The parameter is named @uniqueID, but it is compared against the linkID column.
        cmd.Parameters.Add(dao.CreateParameter("@uniqueID", uniqueID))
        Return dao.GetSingle(Of WebLinkDTO)(cmd, MapperFactory)
    End Function

    Public Function GetByUser(sAMAccountName As String) As IList(Of WebLinkDTO)
        ' The INNER JOIN resolves the account name to a userID, so an unknown name returns an
        ' empty list. SELECT * returns the columns of both tables, and the WebLinkDTO mapper reads
        ' from that combined row.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM [WIP].[links] AS links INNER JOIN AD.users AS users ON links.userID=users.userID WHERE sAMAccountName=@sAMAccountName ORDER by links.sortIndex;")
        cmd.Parameters.Add(dao.CreateParameter("@sAMAccountName", sAMAccountName, 255, False))
        Return dao.GetList(Of WebLinkDTO)(cmd, MapperFactory)
    End Function

    Public Function GetByPersonDTO(userID As Integer) As IList(Of WebLinkPersistDTO)
        ' Ordered by sortIndex, like GetByUser, so both lists hold a user's links in the same
        ' order.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM WIP.links WHERE userID=@userID ORDER BY sortIndex;")
        cmd.Parameters.Add(dao.CreateParameter("@userID", userID))
        Return dao.GetList(Of WebLinkPersistDTO)(cmd, MapperFactory)
    End Function
End Class
End Namespace
