Namespace Services
    ''' <summary>
    ''' Each call builds a fresh command from the SQL text and hands it to the dao, together with
    ''' the mapper factory, to get a typed list back.
    ''' </summary>
    Public Class DirectoryMediaService

#Region " Fields "

        ''' <summary>
        ''' Declared as DBDao but holds a DaoDirectory, so every command this service runs goes
        ''' through that directory DAO.
        ''' </summary>
        Private dao As BELNOVIK.Core.Data.DBDao
        Private ReadOnly MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory = Nothing

#End Region

#Region " Constructors "

        Public Sub New()
            dao = New Data.DaoDirectory()
            ' Set once here and passed to every GetList call, so the row-to-object mapping for
            ' DirectoryMedia comes from this factory.
            MapperFactory = New DataMappers.DirectoryMapperFactory
        End Sub

#End Region

#Region " Data access "

        ''' <summary>
        ''' Only active media, in sortIndex order.
        ''' </summary>
        Public Function GetActiveMedia() As IList(Of DirectoryMedia)
            Dim sql As String = "SELECT * FROM [Directory].[media] WHERE isActive=1 ORDER BY sortIndex;"
            ' No parameters are added because the query takes no input.
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            Return dao.GetList(Of DirectoryMedia)(command, MapperFactory)
        End Function

#End Region

    End Class
End Namespace
