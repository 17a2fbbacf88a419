' Builds a list of enabled directory people, each with the active media linked to them, from one
' joined query. GetEnabled walks the rows in order and folds consecutive rows that share a userID
' into one DirectoryPersonMedia. Person columns are mapped once per person and media columns once
' per row, each through its own mapper from the directory mapper factory.
Namespace Services
    Public Class DirectoryPersonMediaService

#Region " Members "

        Private dao As BELNOVIK.Core.Data.DBDao
        Public ReadOnly MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory = Nothing

#End Region

#Region " Constructors "

        Public Sub New()
            dao = New Data.DaoDirectory()
            MapperFactory = New DataMappers.DirectoryMapperFactory
        End Sub

#End Region

#Region " Data access: Read "

        Public Function GetEnabled() As IList(Of DirectoryPersonMedia)
            ' The left joins keep people who have no media, giving one row whose media columns are
            ' null. Media with isActive other than 1 are filtered out before the join, so links to
            ' them also show up as null media.
            Dim sql As String = "SELECT people.*, media.* FROM Directory.[vwPeople] AS people LEFT OUTER JOIN Directory.media_users AS media_users ON people.userID=media_users.userID LEFT OUTER JOIN (SELECT * FROM Directory.media WHERE isActive=1) AS media ON media_users.mediaID = media.mediaID 
              WHERE people.isEnabled=1 ORDER BY people.lastname, people.firstname, people.userID;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            Dim people As New List(Of DirectoryPersonMedia)
            ' Both mappers read the same reader row, one taking the person columns and the other
            ' the media columns.
            Dim mapperMedia As BELNOVIK.Core.Data.Mappers.IDataMapper = MapperFactory.GetMapper(GetType(DirectoryMedia))
            Dim mapperPerson As BELNOVIK.Core.Data.Mappers.IDataMapper = MapperFactory.GetMapper(GetType(DirectoryPersonMedia))
            command.Connection.Open()
            Try
                Dim currPerson As DirectoryPersonMedia = Nothing
                Using reader As IDataReader = command.ExecuteReader
                    Dim ordPerson As Integer = reader.GetOrdinal("userID")
                    Dim ordMedia As Integer = reader.GetOrdinal("mediaID")
                    Do While reader.Read
                        ' A new person starts whenever userID differs from the previous row's; the
                        ' ORDER BY ends on userID so all rows of one person arrive consecutively.
                        If (currPerson Is Nothing) OrElse (currPerson.UserID <> reader(ordPerson)) Then 'create the person object
                            currPerson = CType(mapperPerson.Map(reader), DirectoryPersonMedia)
                            people.Add(currPerson)
                        End If
                        ' A null mediaID marks a row without an active medium, so nothing is added
                        ' to the person's Media list for that row.
                        If Not reader.IsDBNull(ordMedia) Then 'create the media, otherwise null
                            currPerson.Media.Add(CType(mapperMedia.Map(reader), DirectoryMedia))
                        End If
                    Loop
                End Using
            Finally
                command.Connection.Close()
            End Try
            Return people
        End Function

#End Region

    End Class
End Namespace
