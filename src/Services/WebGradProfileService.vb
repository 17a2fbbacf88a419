Namespace Services
    ''' <summary>
    ''' Saves graduate web profiles through the persister.
    ''' </summary>
    Public Class WebGradProfileService

#Region " Fields "

        Private ReadOnly Persister As Persistence.WebGradProfileDTOPersister = Nothing
        Private ReadOnly MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory = Nothing
        Private dao As BELNOVIK.Core.Data.DBDao

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Builds the dao, the persister and the mapper factory; only the persister is used by
        ''' Save.
        ''' </summary>
        Public Sub New()
            dao = New Data.DaoDirectory()
            Persister = New Persistence.WebGradProfileDTOPersister
            MapperFactory = New DataMappers.DirectoryMapperFactory
        End Sub

#End Region

#Region " Methods: Save "

        ''' <summary>
        ''' Writing goes only through the persister, and this service does no reading of its own.
        ''' </summary>
        Public Sub Save(ByVal entity As Directory.WebGradProfilePersistDTO)
            ' The entity goes to the persister as received, with no checks or changes here.
            Persister.Save(entity)
        End Sub

#End Region

    End Class
End Namespace
