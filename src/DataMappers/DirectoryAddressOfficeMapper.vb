' Turns the current row of a data reader into a DirectoryAddress built through its five-argument
' constructor. The first Map call looks up the five column positions by name and caches them in
' the instance. Every later call reuses those positions without looking the names up again. A null
' column becomes an empty string rather than Nothing, so the constructor receives no Nothing
' values.
Imports GARROLIX.Directory.DTO
Imports System.Data
Imports BELNOVIK.Core.Data.Mappers

Namespace DataMappers

    ''' <summary>
    ''' Maps one row to a DirectoryAddress using the unnumbered column names after a prefix, office_
    ''' unless another is given. Ordinals are cached from the first reader, so one instance serves
    ''' one column layout.
    ''' </summary>
    Public Class DirectoryAddressOfficeMapper
        Implements IDataMapper

        ''' <summary>
        ''' Stays False until the positions are cached. If GetOrdinal throws because a column is
        ''' missing, the flag is never set and the next Map call tries the lookup again.
        ''' </summary>
        Private m_isInitialized As Boolean = False
        Private ReadOnly m_prefix As String

        ''' <summary>
        ''' The prefix is joined to each name as given. The default gives office_city, office_state
        ''' and so on, while an empty prefix, as the factory passes, gives plain city, state,
        ''' postalcode, addressline1 and addressline2.
        ''' </summary>
        Public Sub New(Optional ByVal prefix As String = "office_")
            m_prefix = prefix
        End Sub

        Private m_ordinal_office_city As Int32
        Private m_ordinal_office_state As Int32
        Private m_ordinal_office_postalcode As Int32
        Private m_ordinal_office_addressline1 As Int32
        Private m_ordinal_office_addressline2 As Int32

        Private Sub InitializeMapper(ByVal reader As IDataReader)
            PopulateOrdinals(reader)
            ' Do not perform any additional setup unless necessary and known to be cross-platform/cross-database compatible.
            m_isInitialized = True
        End Sub
        ''' <summary>
        ''' This is public, but calling it directly does not set m_isInitialized, so Map would still
        ''' repeat the lookups on its first call.
        ''' </summary>
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_office_city = reader.GetOrdinal(m_prefix & "city")
            m_ordinal_office_state = reader.GetOrdinal(m_prefix & "state")
            m_ordinal_office_postalcode = reader.GetOrdinal(m_prefix & "postalcode")
            m_ordinal_office_addressline1 = reader.GetOrdinal(m_prefix & "addressline1")
            m_ordinal_office_addressline2 = reader.GetOrdinal(m_prefix & "addressline2")
        End Sub
        ''' <summary>
        ''' Only the first call resolves positions. A later reader with the same column names in
        ''' different positions would still be read at the cached positions.
        ''' </summary>
        Public Function Map(ByVal reader As IDataReader) As Object Implements IDataMapper.Map
            If Not m_isInitialized Then InitializeMapper(reader)

            Dim addr1 As String = ""
            Dim addr2 As String = ""
            Dim city As String = ""
            Dim state As String = ""
            Dim postalcode As String = ""

            If Not reader.IsDBNull(m_ordinal_office_addressline1) Then addr1 = reader.GetString(m_ordinal_office_addressline1)
            If Not reader.IsDBNull(m_ordinal_office_addressline2) Then addr2 = reader.GetString(m_ordinal_office_addressline2)
            If Not reader.IsDBNull(m_ordinal_office_city) Then city = reader.GetString(m_ordinal_office_city)
            If Not reader.IsDBNull(m_ordinal_office_state) Then state = reader.GetString(m_ordinal_office_state)
            If Not reader.IsDBNull(m_ordinal_office_postalcode) Then postalcode = reader.GetString(m_ordinal_office_postalcode)

            Return New DirectoryAddress(addr1, addr2, city, state, postalcode)

        End Function

    End Class

End Namespace
