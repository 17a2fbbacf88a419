Imports System.Data
Imports BELNOVIK.Core.Data.Mappers

Namespace DataMappers
''' <summary>
''' Maps a Directory.media row: mediaID, descr, sortIndex, isActive and notes.
''' </summary>
Public Class DirectoryMediaMapper
    Implements IDataMapper

    ''' <summary>
    ''' Set once the first reader's column positions are cached; from then on Map reuses them, so
    ''' every reader given to this instance must have the same column order.
    ''' </summary>
    Private m_isInitialized As Boolean = False

    Private m_ordinal_mediaID As Integer
    Private m_ordinal_descr As Integer
    Private m_ordinal_sortIndex As Integer
    Private m_ordinal_isActive As Integer
    Private m_ordinal_notes As Integer

    Private Sub InitializeMapper(reader As IDataReader)
        PopulateOrdinals(reader)
        m_isInitialized = True
    End Sub

    ''' <summary>
    ''' Each GetOrdinal throws when the named column is missing, so the query must return all five
    ''' columns.
    ''' </summary>
    Public Sub PopulateOrdinals(reader As IDataReader)
        m_ordinal_mediaID = reader.GetOrdinal("mediaID")
        m_ordinal_descr = reader.GetOrdinal("descr")
        m_ordinal_sortIndex = reader.GetOrdinal("sortIndex")
        m_ordinal_isActive = reader.GetOrdinal("isActive")
        m_ordinal_notes = reader.GetOrdinal("notes")
    End Sub

    Public Function Map(reader As IDataReader) As Object Implements IDataMapper.Map
        If Not m_isInitialized Then InitializeMapper(reader)

        ' A NULL column leaves its property at the new object's starting value; mediaID and
        ' sortIndex are read as 16-bit integers and isActive as a Boolean.
        Dim m_DirectoryMedia As New DirectoryMedia()
        With m_DirectoryMedia
            If Not reader.IsDBNull(m_ordinal_mediaID) Then .MediaID = reader.GetInt16(m_ordinal_mediaID)
            If Not reader.IsDBNull(m_ordinal_descr) Then .Description = reader.GetString(m_ordinal_descr)
            If Not reader.IsDBNull(m_ordinal_sortIndex) Then .SortIndex = reader.GetInt16(m_ordinal_sortIndex)
            If Not reader.IsDBNull(m_ordinal_isActive) Then .IsActive = reader.GetBoolean(m_ordinal_isActive)
            If Not reader.IsDBNull(m_ordinal_notes) Then .Notes = reader.GetString(m_ordinal_notes)
        End With

        ' Returned as Object, as IDataMapper.Map requires; the caller casts it.
        Return m_DirectoryMedia
    End Function

End Class
End Namespace
