' Maps a reader row with id, name, abbreviation and fips_state columns onto a new USStateBrief,
' the four-column counterpart of the wider state mapping. Column positions are resolved by name on
' the first Map call and cached for all later rows.
Imports GARROLIX.Directory.DTO
Imports BELNOVIK.Core.Data.Mappers
Imports System.Data

Namespace DataMappers

    Public Class USStateBriefMapper
        Implements IDataMapper

        Private m_isInitialized As Boolean = False
        Private m_ordinal_id As Int32
        Private m_ordinal_name As Int32
        Private m_ordinal_abbreviation As Int32
        Private m_ordinal_fips_state As Int32


        Private Sub InitializeMapper(ByVal reader As IDataReader)
            ' Initialize the ordinals.
            PopulateOrdinals(reader)
            ' Do not perform any additional setup unless necessary and known to be cross-platform/cross-database compatible.
            m_isInitialized = True
        End Sub
        ''' <summary>
        ''' If any column is missing, GetOrdinal throws before m_isInitialized is set, so the lookup
        ''' is repeated on the next call.
        ''' </summary>
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_id = reader.GetOrdinal("id")
            m_ordinal_name = reader.GetOrdinal("name")
            m_ordinal_abbreviation = reader.GetOrdinal("abbreviation")
            m_ordinal_fips_state = reader.GetOrdinal("fips_state")
        End Sub

        Public Function Map(ByVal reader As IDataReader) As Object Implements IDataMapper.Map
            ' Initialize the mapper before first use.
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If
            Dim object_USStateBrief As New USStateBrief()
            With object_USStateBrief
                If Not reader.IsDBNull(m_ordinal_id) Then .id = reader.GetInt32(m_ordinal_id)

                If Not reader.IsDBNull(m_ordinal_name) Then .name = reader.GetString(m_ordinal_name)
                If Not reader.IsDBNull(m_ordinal_abbreviation) Then .abbreviation = reader.GetString(m_ordinal_abbreviation)

                ' fips_state is read with GetString, so the column must come back as text rather
                ' than a number.
                If Not reader.IsDBNull(m_ordinal_fips_state) Then .fips_state = reader.GetString(m_ordinal_fips_state)

            End With
            Return object_USStateBrief

        End Function
    End Class

End Namespace
