' Saves a DirectoryProfilePersistDTO by passing it to the profile persister. The constructor also
' creates a DaoDirectory and the directory mapper factory, held in fields.
Namespace Services
    Public Class DirectoryProfileService

#Region " Fields "

        Private dao As BELNOVIK.Core.Data.DBDao
        Private ReadOnly Persister As Persistence.DirectoryProfileDTOPersister
        Private ReadOnly MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory

#End Region

#Region " Constructors "

        Public Sub New()
            dao = New Data.DaoDirectory
            Persister = New Persistence.DirectoryProfileDTOPersister
            MapperFactory = New DataMappers.DirectoryMapperFactory
        End Sub

#End Region

#Region " Methods: Save "

        Public Sub Save(ByRef entity As DTO.DirectoryProfilePersistDTO)
            Persister.Save(entity)
        End Sub

#End Region

    End Class
End Namespace
