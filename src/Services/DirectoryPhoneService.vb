Namespace Services
    ''' <summary>
    ''' Reads and saves a person's phone numbers.
    ''' </summary>
    Public Class DirectoryPhoneService

#Region " Fields "

        'Persisters and mapperFactory
        Private ReadOnly Persister As Persistence.DirectoryPhoneDTOPersister = Nothing
        ''' <summary>
        ''' Set only in the constructor and used by the reads; saves go through Persister instead.
        ''' </summary>
        Private ReadOnly MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory = Nothing
        Private dao As BELNOVIK.Core.Data.DBDao

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Each instance builds its own dao, persister and mapper factory, so two services share no
        ''' connection state through these fields.
        ''' </summary>
        Public Sub New()
            dao = New Data.DaoDirectory()
            Persister = New Persistence.DirectoryPhoneDTOPersister
            MapperFactory = New DataMappers.DirectoryMapperFactory
        End Sub

#End Region

#Region " Data access "

        ''' <summary>
        ''' Saving goes only through the persister; dao and MapperFactory take no part in it.
        ''' </summary>
        Public Sub Save(ByRef coll As DirectoryPhonePersistCollection)
            Persister.Save(coll)
        End Sub

        ''' <summary>
        ''' userID is bound as a parameter, so one call returns every phone row for that user, for
        ''' example home numbers before mobile ones if home has the lower type id.
        ''' </summary>
        Public Function GetByPersonDTO(ByVal userID As Integer) As IList(Of DirectoryPhonePersistDTO)
            ' Rows are grouped by phoneNumberTypeID, then ordered by sortIndex within each type.
            Dim sql As String = "SELECT * FROM [Directory].[phoneNumbers] WHERE userID=@userID ORDER BY phoneNumberTypeID, sortIndex;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            ' The name must match the @userID placeholder in the SQL text, or the query cannot
            ' bind the value.
            command.Parameters.Add(dao.CreateParameter("@userID", userID))
            ' GetList uses MapperFactory to turn the rows into DirectoryPhonePersistDTO objects,
            ' in the order the query returns them.
            Return dao.GetList(Of DirectoryPhonePersistDTO)(command, MapperFactory)
        End Function

#End Region

    End Class
End Namespace
