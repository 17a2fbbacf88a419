Imports System.Data
Imports BELNOVIK.Core.Data.Mappers
Imports GARROLIX.Directory.DTO

Namespace DataMappers
''' <summary>
''' Maps a Directory.addresses row into a DirectoryAddressPersistDTO.
''' </summary>
Public Class DirectoryAddressPersistDTOMapper
    Implements IDataMapper

    ''' <summary>
    ''' Map looks up the column positions only on its first call, from that first reader; every
    ''' later reader given to the same instance must return these columns at the same positions.
    ''' </summary>
    Private m_isInitialized As Boolean = False

    ''' <summary>
    ''' Column positions in the reader, filled by PopulateOrdinals and used by Map on every row.
    ''' </summary>
    Private m_ordinal_addressID As Integer
    Private m_ordinal_addressTypeID As Integer
    Private m_ordinal_addressLine1 As Integer
    Private m_ordinal_addressLine2 As Integer
    Private m_ordinal_addressLine3 As Integer
    Private m_ordinal_city As Integer
    Private m_ordinal_state As Integer
    Private m_ordinal_postalCode As Integer
    Private m_ordinal_country As Integer

    Private Sub InitializeMapper(reader As IDataReader)
        PopulateOrdinals(reader)
        m_isInitialized = True
    End Sub

    ''' <summary>
    ''' GetOrdinal finds each column by name, so the query must return all nine columns (extra ones
    ''' are ignored) and a missing one makes it throw. Calling this directly refreshes the positions
    ''' but leaves m_isInitialized as it is.
    ''' </summary>
    Public Sub PopulateOrdinals(reader As IDataReader)
        m_ordinal_addressID = reader.GetOrdinal("addressID")
        m_ordinal_addressTypeID = reader.GetOrdinal("addressTypeID")
        m_ordinal_addressLine1 = reader.GetOrdinal("addressLine1")
        m_ordinal_addressLine2 = reader.GetOrdinal("addressLine2")
        m_ordinal_addressLine3 = reader.GetOrdinal("addressLine3")
        m_ordinal_city = reader.GetOrdinal("city")
        m_ordinal_state = reader.GetOrdinal("state")
        m_ordinal_postalCode = reader.GetOrdinal("postalCode")
        m_ordinal_country = reader.GetOrdinal("country")
    End Sub

    Public Function Map(reader As IDataReader) As Object Implements IDataMapper.Map
        If Not m_isInitialized Then InitializeMapper(reader)

        ' Each property is set only when its column is not NULL, so a NULL leaves the value the
        ' new DTO starts with; addressTypeID is read as a 16-bit integer and addressID as a 32-bit
        ' one, so the reader must return them in those types.
        Dim m_Address As New DirectoryAddressPersistDTO()
        With m_Address
            If Not reader.IsDBNull(m_ordinal_addressID) Then .addressID = reader.GetInt32(m_ordinal_addressID)
            If Not reader.IsDBNull(m_ordinal_addressTypeID) Then .addressTypeID = reader.GetInt16(m_ordinal_addressTypeID)
            If Not reader.IsDBNull(m_ordinal_addressLine1) Then .addressLine1 = reader.GetString(m_ordinal_addressLine1)
            If Not reader.IsDBNull(m_ordinal_addressLine2) Then .addressLine2 = reader.GetString(m_ordinal_addressLine2)
            If Not reader.IsDBNull(m_ordinal_addressLine3) Then .addressLine3 = reader.GetString(m_ordinal_addressLine3)
            If Not reader.IsDBNull(m_ordinal_city) Then .city = reader.GetString(m_ordinal_city)
            If Not reader.IsDBNull(m_ordinal_state) Then .state = reader.GetString(m_ordinal_state)
            If Not reader.IsDBNull(m_ordinal_postalCode) Then .postalCode = reader.GetString(m_ordinal_postalCode)
            If Not reader.IsDBNull(m_ordinal_country) Then .country = reader.GetString(m_ordinal_country)
        End With

        Return m_Address
    End Function

End Class
End Namespace
