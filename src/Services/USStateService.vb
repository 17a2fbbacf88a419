Namespace Services
    ''' <summary>
    ''' Reads and saves US state lookup rows.
    ''' </summary>
    Public Class USStateService

#Region " Fields "

        'Persisters and mapperFactory
        Private dao As BELNOVIK.Core.Data.SqlDao
        ''' <summary>
        ''' Both read-only fields are set only in the constructor; Persister serves Save and
        ''' MapperFactory serves the reads.
        ''' </summary>
        Private ReadOnly Persister As Persistence.USStateDTOPersister
        Private ReadOnly MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory

#End Region

#Region " Constructors "

        Public Sub New()
            ' The dao field is typed SqlDao here, but it still receives the same DaoDirectory used
            ' by the other services.
            dao = New Data.DaoDirectory
            Persister = New Persistence.USStateDTOPersister
            MapperFactory = New DataMappers.DirectoryMapperFactory
        End Sub

#End Region

#Region " Methods: Save "

        ''' <summary>
        ''' Writing goes through the persister alone; the entity is passed on as it was received.
        ''' </summary>
        Public Sub Save(ByRef entity As DTO.USStateDTO)
            Persister.Save(entity)
        End Sub

#End Region

#Region " Methods: Get "

        Public Function GetDTO(ByVal uniqueID As Integer) As DTO.USStateDTO
            ' The lookup matches on the id column, and the uniqueID argument is bound to
            ' @uniqueID.
            Dim sql As String = "SELECT * FROM [Lookup].[us_states] WHERE id=@uniqueID;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            command.Parameters.Add(dao.CreateParameter("@uniqueID", uniqueID))

            ' The type argument tells GetSingle to build a USStateDTO from the row through the
            ' mapper factory.
            Return dao.GetSingle(Of DTO.USStateDTO)(command, MapperFactory)
        End Function

        ''' <summary>
        ''' Same query as GetDTO; only the mapped type differs.
        ''' </summary>
        Public Function GetBrief(ByVal uniqueID As Integer) As USStateBrief
            Dim sql As String = "SELECT * FROM [Lookup].[us_states] WHERE id=@uniqueID;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            command.Parameters.Add(dao.CreateParameter("@uniqueID", uniqueID))
            ' The result differs from GetDTO only through the type argument, so the mapper factory
            ' must be able to build both USStateDTO and USStateBrief from the same row.
            Return dao.GetSingle(Of USStateBrief)(command, MapperFactory)
        End Function

        Public Function GetStatesBrief() As IList(Of USStateBrief)
            ' Returns every row, whatever its status, sorted by name.
            Dim sql As String = "SELECT * FROM [Lookup].[us_states] ORDER BY name;"
            ' No parameters are added because the query filters nothing.
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            Return dao.GetList(Of USStateBrief)(command, MapperFactory)
        End Function

#End Region

    End Class
End Namespace
