' Maps a reader row holding groupID, descr, abbrev and sortIndex columns onto a new
' DirectoryGroupKioskList. Column positions are looked up once, on the first Map call, and reused
' for every later row. Later readers must therefore put those columns at the same positions as the
' first one.
Imports GARROLIX.Directory.DTO
Imports System.Data
Imports BELNOVIK.Core.Data.Mappers

Namespace DataMappers

    Public Class DirectoryGroupKioskListMapper
        Implements IDataMapper

        ''' <summary>
        ''' Set only after all four lookups succeed, so a missing column makes the next Map call try
        ''' again.
        ''' </summary>
        Private m_isInitialized As Boolean = False

        Private m_ordinal_groupID As Int32
        Private m_ordinal_descr As Int32
        Private m_ordinal_abbrev As Int32
        Private m_ordinal_sortIndex As Int32

        Private Sub InitializeMapper(ByVal reader As IDataReader)
            ' Initialize the ordinals.
            PopulateOrdinals(reader)
            ' Do not perform any additional setup unless necessary and known to be cross-platform/cross-database compatible.
            m_isInitialized = True
        End Sub
        ''' <summary>
        ''' GetOrdinal throws if any of the four names is absent, which leaves the mapper
        ''' uninitialized.
        ''' </summary>
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_groupID = reader.GetOrdinal("groupID")
            m_ordinal_descr = reader.GetOrdinal("descr")
            m_ordinal_abbrev = reader.GetOrdinal("abbrev")
            m_ordinal_sortIndex = reader.GetOrdinal("sortIndex")
        End Sub
        Public Function Map(ByVal reader As IDataReader) As Object Implements IDataMapper.Map
            ' Initialize the mapper before first use.
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            ' A fresh object is built per row; only the cached positions carry over between calls.
            Dim object_DirectoryGroup As New DirectoryGroupKioskList()
            With object_DirectoryGroup
                ' Null columns are skipped, so those properties keep whatever value the new object
                ' started with. groupID is read as a 32-bit integer and sortIndex as a 16-bit one.
                If Not reader.IsDBNull(m_ordinal_groupID) Then .GroupID = reader.GetInt32(m_ordinal_groupID)
                If Not reader.IsDBNull(m_ordinal_descr) Then .Description = reader.GetString(m_ordinal_descr)
                If Not reader.IsDBNull(m_ordinal_abbrev) Then .Abbreviation = reader.GetString(m_ordinal_abbrev)
                If Not reader.IsDBNull(m_ordinal_sortIndex) Then .SortIndex = reader.GetInt16(m_ordinal_sortIndex)
            End With

            Return object_DirectoryGroup

        End Function

    End Class

End Namespace
