' Saves and reads a person's affiliations. Save passes the collection to the persister.
' GetByPersonDTO returns the user's WIP.affiliations rows as persist DTOs. The private properties
' only expose fields that are set when the instance is created.
Imports System.Data
Imports GARROLIX.Directory.Data
Imports GARROLIX.Directory.Persistence
Imports BELNOVIK.Core.Data
Imports BELNOVIK.Core.Data.Mappers
Imports GARROLIX.Directory.DataMappers

Namespace Services
Public Class WebAffiliationService

    Private ReadOnly Property Persister() As WebAffiliationDTOPersister
        Get
            Return _Persister
        End Get
    End Property
    Private ReadOnly Property MapperFactory() As IDataMapperFactory
        Get
            Return _MapperFactory
        End Get
    End Property

    Private dao As DBDao = New DaoDirectory()
    Private _Persister As WebAffiliationDTOPersister = New WebAffiliationDTOPersister()
    Private _MapperFactory As IDataMapperFactory = New DirectoryMapperFactory()

    Public Sub Save(ByRef coll As WebAffiliationPersistCollection)
        Persister.Save(coll)
    End Sub
    Public Function GetByPersonDTO(userID As Integer) As IList(Of WebAffiliationPersistDTO)
        ' Rows come back in sortIndex order, so the list keeps the stored order.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM [WIP].[affiliations] WHERE userID=@userID ORDER BY sortIndex;")
        cmd.Parameters.Add(dao.CreateParameter("@userID", userID))
        Return dao.GetList(Of WebAffiliationPersistDTO)(cmd, MapperFactory)
    End Function
End Class
End Namespace
