Imports GARROLIX.Directory.Data
Imports GARROLIX.Directory.Persistence
Imports BELNOVIK.Core.Data
Imports BELNOVIK.Core.Data.Mappers
Imports GARROLIX.Directory.DataMappers

Namespace Services
''' <summary>
''' Saves a person's web profile by passing the DTO to WebProfileDTOPersister.
''' </summary>
Public Class WebProfileService
    Private ReadOnly Persister As WebProfileDTOPersister = Nothing
    Private ReadOnly MapperFactory As IDataMapperFactory = Nothing
    Private dao As DBDao = New DaoDirectory()

    ''' <summary>
    ''' ReadOnly fields can be assigned only in a constructor, so both collaborators are built here,
    ''' replacing the Nothing given at declaration.
    ''' </summary>
    Public Sub New()
        Persister = New WebProfileDTOPersister()
        MapperFactory = New DirectoryMapperFactory()
    End Sub

    Public Sub Save(ByVal entity As WebProfilePersistDTO)
        ' The entity is handed on as is, and a Nothing entity is not checked here before it
        ' reaches the persister.
        Persister.Save(entity)
    End Sub
End Class
End Namespace
