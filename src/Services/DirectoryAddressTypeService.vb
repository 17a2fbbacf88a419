' Reads and saves directory address types. Save passes the DTO to the type persister. The two
' reads query the addressTypes table and map rows into DirectoryAddressTypeDTO through the
' directory mapper factory created in the constructor.
Namespace Services
    Public Class DirectoryAddressTypeService

#Region " Fields "

        'Persisters and mapperFactory
        Private dao As BELNOVIK.Core.Data.DBDao
        Private ReadOnly Persister As Persistence.DirectoryAddressTypeDTOPersister
        Private MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory

#End Region

#Region " Constructors "

        Public Sub New()
            dao = New Data.DaoDirectory()
            Persister = New Persistence.DirectoryAddressTypeDTOPersister
            MapperFactory = New DataMappers.DirectoryMapperFactory()
        End Sub

#End Region

#Region " Methods: Data Access "

        Public Sub Save(ByRef entity As DTO.DirectoryAddressTypeDTO)
            Persister.Save(entity)
        End Sub

        Public Function GetDTO(ByVal uniqueID As Integer) As DTO.DirectoryAddressTypeDTO
            Dim sql As String = "SELECT * FROM [Directory].[addressTypes] WHERE addressTypeID=@uniqueID;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            command.Parameters.Add(dao.CreateParameter("@uniqueID", uniqueID))

            ' GetSingle receives the command and the factory, and maps the row found by
            ' addressTypeID.
            Return dao.GetSingle(Of DTO.DirectoryAddressTypeDTO)(command, MapperFactory)
        End Function

        Public Function GetActiveTypeDTOs() As IList(Of DTO.DirectoryAddressTypeDTO)
            ' Only rows with isActive=1 are returned. With no ORDER BY, the order of the rows is
            ' left to the database.
            Dim sql As String = "SELECT * FROM [Directory].[addressTypes] WHERE isActive=1;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            Return dao.GetList(Of DTO.DirectoryAddressTypeDTO)(command, MapperFactory)
        End Function

#End Region

    End Class
End Namespace
