' Stores, deletes and reads a user's CV bytes kept in the cv column of WIP.profiles. Save and
' Delete go through the persister. GetCV and HasCV each run a one-value query by userID through
' the dao.
Imports System.Data
Imports GARROLIX.Directory.Data
Imports GARROLIX.Directory.Persistence
Imports BELNOVIK.Core.Data
Imports BELNOVIK.Core.Data.Mappers
Imports GARROLIX.Directory.DataMappers

Namespace Services
Public Class WebCVService
    Private dao As New DaoDirectory()
    Private ReadOnly Persister As WebCVDTOPersister = New WebCVDTOPersister()
    Private ReadOnly MapperFactory As IDataMapperFactory = New DirectoryMapperFactory()

    Public Sub Save(ByRef entity As FileUploadDTO)
        Persister.Save(entity)
    End Sub
    Public Sub Delete(userID As Integer)
        Persister.Delete(userID)
    End Sub

    ''' <summary>
    ''' Returns the stored CV bytes from WIP.profiles for the user, or Nothing when none is stored.
    ''' </summary>
    Public Function GetCV(userID As Integer) As Byte()
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT cv FROM WIP.profiles WHERE userID=@userID;")
        cmd.Parameters.Add(dao.CreateParameter("@userID", userID))
        ' TryCast returns Nothing for any result that is not a Byte array, instead of throwing.
        Return TryCast(dao.ExecuteScalar(cmd), Byte())
    End Function
    Public Function HasCV(userID As Integer) As Boolean
        ' The CASE yields 0 or 1, which CBool turns into False or True. The bytes themselves are
        ' not transferred just to test for a CV.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT CASE WHEN cv IS NULL THEN 0 ELSE 1 END FROM WIP.profiles WHERE userID=@userID;")
        cmd.Parameters.Add(dao.CreateParameter("@userID", userID))
        Return CBool(dao.ExecuteScalar(cmd))
    End Function
End Class
End Namespace
