' Passes a DirectoryCampusPersistDTO to the campus persister for saving. The constructor creates
' the persister together with a DaoDirectory and the directory mapper factory.
Namespace Services
    Public Class DirectoryCampusService

#Region " Members "

        Private dao As BELNOVIK.Core.Data.DBDao
        Private ReadOnly Persister As Persistence.DirectoryCampusDTOPersister
        Private ReadOnly MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory

#End Region

#Region " Constructors "

        Public Sub New()
            dao = New Data.DaoDirectory
            Persister = New Persistence.DirectoryCampusDTOPersister
            MapperFactory = New DataMappers.DirectoryMapperFactory
        End Sub

#End Region

#Region " Methods: Save "

        Public Sub Save(ByRef entity As DTO.DirectoryCampusPersistDTO)
            Persister.Save(entity)
        End Sub

#End Region

    End Class
End Namespace
