' Reads directory addresses and saves them in collections. A single address or all of a person's
' addresses are read through DaoDirectory and the directory mapper factory, and saving an address
' collection is handed to the address persister. Lookups of active address types and brief state
' lists are forwarded to their own services. Each read builds a parameterised command and lets
' GetSingle or GetList map the rows.
Namespace Services
    Public Class DirectoryAddressService

#Region " Fields "

        'Persisters and mapperFactory
        Private dao As BELNOVIK.Core.Data.DBDao
        Private Persister As Persistence.DirectoryAddressDTOPersister
        Private MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory

#End Region

#Region " Constructors "

        Public Sub New()
            dao = New Data.DaoDirectory()
            Persister = New Persistence.DirectoryAddressDTOPersister
            MapperFactory = New DataMappers.DirectoryMapperFactory
        End Sub

#End Region

#Region " Data access "

        Public Sub Save(ByRef coll As DirectoryAddressPersistCollection)
            Persister.Save(coll)
        End Sub

        Public Function GetAddress(ByVal uniqueID As Integer) As DirectoryAddress
            ' The join adds the type's descr and sortIndex as addressType and addressSort, next to
            ' the address columns. An address whose addressTypeID has no matching type row is not
            ' returned.
            Dim sql As String = _
                "SELECT addr.*, aType.descr AS addressType, aType.sortIndex AS addressSort FROM [Directory].[addresses]  AS addr " & _
                "INNER JOIN [Directory].[addressTypes] AS aType on addr.addressTypeID=aType.addressTypeID " & _
                "WHERE addressID=@uniqueID;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            command.Parameters.Add(dao.CreateParameter("@uniqueID", uniqueID))

            Return dao.GetSingle(Of DirectoryAddress)(command, MapperFactory)
        End Function

#End Region

#Region " Methods: Helpers "

        Public Function GetActiveAddressTypeDTO() As IList(Of DTO.DirectoryAddressTypeDTO)
            ' A new service instance is created on each call, so nothing is cached between calls.
            Dim svc As New DirectoryAddressTypeService
            Return svc.GetActiveTypeDTOs
        End Function

        Public Function GetStatesBrief() As IList(Of USStateBrief)
            Dim svc As New USStateService
            Return svc.GetStatesBrief
        End Function

#End Region

#Region " Methods: Temp "

        Public Function GetByPersonDTO(ByVal userID As Integer) As IList(Of DTO.DirectoryAddressPersistDTO)
            ' Ordering by addressTypeID and then sortIndex groups the person's addresses by type,
            ' each group in its stored sort order.
            Dim sql As String = "SELECT * FROM Directory.addresses WHERE userID=@userID ORDER BY addressTypeID, sortIndex;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            command.Parameters.Add(dao.CreateParameter("@userID", userID))
            Return dao.GetList(Of DTO.DirectoryAddressPersistDTO)(command, MapperFactory)
        End Function

#End Region

    End Class
End Namespace
