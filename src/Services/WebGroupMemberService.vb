' Saves group-membership collections and reads one user's memberships. Save hands the collection
' to the persister. GetByPersonDTO queries the groupMembers table through the service's own dao
' and builds DTOs with the directory mapper factory.
Imports GARROLIX.Directory.DTO
Imports GARROLIX.Directory.Persistence
Imports GARROLIX.Directory.DataMappers
Imports GARROLIX.Directory.Data
Namespace Services
Public Class WebGroupMemberService
    Private ReadOnly Persister As WebGroupMemberDTOPersister = Nothing
    Private ReadOnly MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory = Nothing
    Private dao As BELNOVIK.Core.Data.DBDao = New DaoDirectory

    Public Sub New()
        Persister = New WebGroupMemberDTOPersister
        MapperFactory = New DirectoryMapperFactory
    End Sub

    Public Sub Save(ByRef coll As WebGroupMemberPersistCollection)
        Persister.Save(coll)
    End Sub

    Public Function GetByPersonDTO(ByVal userID As Integer) As IList(Of WebGroupMemberPersistDTO)
        ' userID is bound as a parameter rather than concatenated into the SQL, and rows come back
        ' ordered by groupID.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM [WIP].[groupMembers] WHERE userID=@userID ORDER BY groupID;")
        cmd.Parameters.Add(dao.CreateParameter("@userID", userID))
        Return dao.GetList(Of WebGroupMemberPersistDTO)(cmd, MapperFactory)
    End Function
End Class
End Namespace
