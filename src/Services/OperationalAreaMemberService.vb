' Reads and saves a person's operational-area memberships. Save hands the collection to the
' persister created in the constructor. GetByPersonDTO maps every DeptAdmin.opAreaMembers row for
' the user into a persist DTO; DirectoryPersonService uses it to load and save a person.
Imports System.Data
Imports GARROLIX.Directory.Data
Imports GARROLIX.Directory.Persistence
Imports BELNOVIK.Core.Data
Imports BELNOVIK.Core.Data.Mappers
Imports GARROLIX.Directory.DataMappers

Namespace Services
Public Class OperationalAreaMemberService
    Private ReadOnly Persister As OperationalAreaMemberDTOPersister = Nothing
    Private ReadOnly MapperFactory As IDataMapperFactory = Nothing
    Private dao As DBDao = New DaoDirectory()

    Public Sub New()
        Persister = New OperationalAreaMemberDTOPersister()
        MapperFactory = New DirectoryMapperFactory()
    End Sub

    Public Sub Save(ByRef coll As OperationalAreaMemberPersistCollection)
        Persister.Save(coll)
    End Sub

    Public Function GetByPersonDTO(userID As Integer) As IList(Of OperationalAreaMemberPersistDTO)
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM [DeptAdmin].[opAreaMembers] WHERE userID=@userID;")
        cmd.Parameters.Add(dao.CreateParameter("@userID", userID))
        Return dao.GetList(Of OperationalAreaMemberPersistDTO)(cmd, MapperFactory)
    End Function
End Class
End Namespace
