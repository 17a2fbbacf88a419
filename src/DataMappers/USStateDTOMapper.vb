' Maps a reader row carrying seventeen state columns onto a new USStateDTO, a fuller counterpart
' of the brief state mapping. As in the other mappers, the first Map call caches each column
' position by name, and later calls only read by position. Each column may be null in any row, and
' a null leaves that DTO property as the new object set it.
Imports BELNOVIK.Core.Data.Mappers
Imports GARROLIX.Directory.DTO
Imports System.Data

Namespace DataMappers

    Public Class USStateDTOMapper
        Implements IDataMapper

        ''' <summary>
        ''' Turned True only after all seventeen lookups succeed; a missing column throws and leaves
        ''' it False.
        ''' </summary>
        Private m_isInitialized As Boolean = False
        ''' <summary>
        ''' One cached position per column. Each is filled by PopulateOrdinals and is valid only for
        ''' readers laid out like the first one Map saw.
        ''' </summary>
        Private m_ordinal_id As Int32
        Private m_ordinal_name As Int32
        Private m_ordinal_abbreviation As Int32
        Private m_ordinal_country As Int32
        Private m_ordinal_type As Int32
        Private m_ordinal_sort As Int32
        Private m_ordinal_status As Int32
        Private m_ordinal_occupied As Int32
        Private m_ordinal_notes As Int32
        Private m_ordinal_fips_state As Int32
        Private m_ordinal_assoc_press As Int32
        Private m_ordinal_standard_federal_region As Int32
        Private m_ordinal_census_region As Int32
        Private m_ordinal_census_region_name As Int32
        Private m_ordinal_census_division As Int32
        Private m_ordinal_census_division_name As Int32
        Private m_ordinal_circuit_court As Int32


        ''' <summary>
        ''' Order matters here: the flag is set after the lookups, so a failed lookup cannot leave
        ''' the mapper marked ready with unset positions.
        ''' </summary>
        Private Sub InitializeMapper(ByVal reader As IDataReader)
            ' Initialize the ordinals.
            PopulateOrdinals(reader)
            ' Do not perform any additional setup unless necessary and known to be cross-platform/cross-database compatible.
            m_isInitialized = True
        End Sub
        ''' <summary>
        ''' Calling this directly refreshes the positions but does not set m_isInitialized, so the
        ''' first Map call repeats the lookups.
        ''' </summary>
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_id = reader.GetOrdinal("id")
            m_ordinal_name = reader.GetOrdinal("name")
            m_ordinal_abbreviation = reader.GetOrdinal("abbreviation")
            m_ordinal_country = reader.GetOrdinal("country")
            m_ordinal_type = reader.GetOrdinal("type")
            m_ordinal_sort = reader.GetOrdinal("sort")
            m_ordinal_status = reader.GetOrdinal("status")
            m_ordinal_occupied = reader.GetOrdinal("occupied")
            m_ordinal_notes = reader.GetOrdinal("notes")
            m_ordinal_fips_state = reader.GetOrdinal("fips_state")
            m_ordinal_assoc_press = reader.GetOrdinal("assoc_press")
            m_ordinal_standard_federal_region = reader.GetOrdinal("standard_federal_region")
            m_ordinal_census_region = reader.GetOrdinal("census_region")
            m_ordinal_census_region_name = reader.GetOrdinal("census_region_name")
            m_ordinal_census_division = reader.GetOrdinal("census_division")
            m_ordinal_census_division_name = reader.GetOrdinal("census_division_name")
            m_ordinal_circuit_court = reader.GetOrdinal("circuit_court")
        End Sub

        Public Function Map(ByVal reader As IDataReader) As Object Implements IDataMapper.Map
            ' Initialize the mapper before first use.
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim object_USStateDTO As New USStateDTO()
            With object_USStateDTO
                ' id and sort are the only values read as 32-bit integers. The other fifteen are
                ' read with GetString, including the region, division and court columns, so those
                ' must come back as text.
                If Not reader.IsDBNull(m_ordinal_id) Then .id = reader.GetInt32(m_ordinal_id)

                If Not reader.IsDBNull(m_ordinal_name) Then .name = reader.GetString(m_ordinal_name)
                If Not reader.IsDBNull(m_ordinal_abbreviation) Then .abbreviation = reader.GetString(m_ordinal_abbreviation)
                If Not reader.IsDBNull(m_ordinal_country) Then .country = reader.GetString(m_ordinal_country)
                If Not reader.IsDBNull(m_ordinal_type) Then .type = reader.GetString(m_ordinal_type)
                ' A null sort leaves the property at the new object's starting value rather than
                ' writing anything.
                If Not reader.IsDBNull(m_ordinal_sort) Then .sort = reader.GetInt32(m_ordinal_sort)
                If Not reader.IsDBNull(m_ordinal_status) Then .status = reader.GetString(m_ordinal_status)
                If Not reader.IsDBNull(m_ordinal_occupied) Then .occupied = reader.GetString(m_ordinal_occupied)
                If Not reader.IsDBNull(m_ordinal_notes) Then .notes = reader.GetString(m_ordinal_notes)
                If Not reader.IsDBNull(m_ordinal_fips_state) Then .fips_state = reader.GetString(m_ordinal_fips_state)
                If Not reader.IsDBNull(m_ordinal_assoc_press) Then .assoc_press = reader.GetString(m_ordinal_assoc_press)
                If Not reader.IsDBNull(m_ordinal_standard_federal_region) Then .standard_federal_region = reader.GetString(m_ordinal_standard_federal_region)
                If Not reader.IsDBNull(m_ordinal_census_region) Then .census_region = reader.GetString(m_ordinal_census_region)
                If Not reader.IsDBNull(m_ordinal_census_region_name) Then .census_region_name = reader.GetString(m_ordinal_census_region_name)
                If Not reader.IsDBNull(m_ordinal_census_division) Then .census_division = reader.GetString(m_ordinal_census_division)
                If Not reader.IsDBNull(m_ordinal_census_division_name) Then .census_division_name = reader.GetString(m_ordinal_census_division_name)
                If Not reader.IsDBNull(m_ordinal_circuit_court) Then .circuit_court = reader.GetString(m_ordinal_circuit_court)


            End With
            ' A new DTO is returned for each row; the mapper keeps only the cached positions
            ' between calls.
            Return object_USStateDTO

        End Function
    End Class

End Namespace
