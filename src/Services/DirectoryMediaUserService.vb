' Links directory people to media. Save accepts either a DirectoryMediaUserDTO or a person DTO; a
' person DTO is first converted into a DirectoryMediaUserDTO, and both go to the media-user
' persister. GetMediaForPerson reads the mediaIDs recorded for one user directly from a data
' reader.
Namespace Services
    Public Class DirectoryMediaUserService

#Region " Fields "

        'Persisters and mapperFactory
        Private ReadOnly Persister As Persistence.DirectoryMediaUserPersister = Nothing
        Private ReadOnly MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory = Nothing
        Private dao As BELNOVIK.Core.Data.DBDao

#End Region

#Region " Constructors "

        Public Sub New()
            dao = New Data.DaoDirectory()
            Persister = New Persistence.DirectoryMediaUserPersister
            MapperFactory = New DataMappers.DirectoryMapperFactory
        End Sub

#End Region

#Region " Methods: Data Access "

        Public Sub Save(ByRef entity As DirectoryMediaUserDTO)
            Persister.Save(entity)
        End Sub

        Public Sub Save(ByRef person As DTO.DirectoryPersonPersistDTO)
            Persister.Save(New DirectoryMediaUserDTO(person))
        End Sub

        Public Function GetMediaForPerson(ByVal userID As Integer) As IList(Of Short)
            Dim sql As String = "SELECT mediaID FROM [Directory].[media_users] WHERE userID=@userID;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            command.Parameters.Add(dao.CreateParameter("@userID", userID))
            Dim media As New List(Of Short)
            ' The connection is opened on the command itself and closed in Finally, so it is
            ' released even when reading throws.
            command.Connection.Open()
            Try
                Using reader As IDataReader = command.ExecuteReader
                    ' The ordinal is looked up once before the loop instead of on every row.
                    Dim ordMedia As Integer = reader.GetOrdinal("mediaID")
                    Do While reader.Read
                        ' Read as a 16-bit integer to fill the Short list. A user with no rows
                        ' gets an empty list, not Nothing.
                        media.Add(reader.GetInt16(ordMedia))
                    Loop
                End Using
            Finally
                command.Connection.Close()
            End Try
            Return media
        End Function

#End Region

    End Class
End Namespace
