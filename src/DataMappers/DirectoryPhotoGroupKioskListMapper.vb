Imports System.Data
Imports BELNOVIK.Core.Data.Mappers


Namespace DataMappers
''' <summary>
''' This mapper turns one row of a photo group list into a DirectoryPhotoGroupKioskList. It caches
''' column ordinals on the first Map call, so one instance should only map rows from the same result
''' shape.
''' </summary>
Public Class DirectoryPhotoGroupKioskListMapper
    Implements IDataMapper

    Private m_isInitialized As Boolean = False

    Private m_ordinal_groupID As Integer
    Private m_ordinal_descr As Integer
    Private m_ordinal_abbrev As Integer
    Private m_ordinal_sortIndex As Integer
    Public Sub New()

    End Sub

    Private Sub InitializeMapper(reader As IDataReader)
        PopulateOrdinals(reader)
        m_isInitialized = True
    End Sub

    ''' <summary>
    ''' All four columns must be present, because GetOrdinal throws on a missing name.
    ''' </summary>
    Public Sub PopulateOrdinals(reader As IDataReader)
        m_ordinal_groupID = reader.GetOrdinal("groupID")
        m_ordinal_descr = reader.GetOrdinal("descr")
        m_ordinal_abbrev = reader.GetOrdinal("abbrev")
        m_ordinal_sortIndex = reader.GetOrdinal("sortIndex")

    End Sub

    ''' <summary>
    ''' Null columns are skipped and leave their defaults. groupID is read with GetInt32 and
    ''' sortIndex with GetInt16, so the columns must have those exact widths or the typed getters
    ''' throw.
    ''' </summary>
    Public Function Map(reader As IDataReader) As Object Implements IDataMapper.Map
        If Not m_isInitialized Then InitializeMapper(reader)

        Dim m_DirectoryPhotoGroup As DirectoryPhotoGroupKioskList = New DirectoryPhotoGroupKioskList()
        With m_DirectoryPhotoGroup
            If Not reader.IsDBNull(m_ordinal_groupID) Then .GroupID = reader.GetInt32(m_ordinal_groupID)
            If Not reader.IsDBNull(m_ordinal_descr) Then .Description = reader.GetString(m_ordinal_descr)
            If Not reader.IsDBNull(m_ordinal_abbrev) Then .Abbreviation = reader.GetString(m_ordinal_abbrev)
            If Not reader.IsDBNull(m_ordinal_sortIndex) Then .SortIndex = reader.GetInt16(m_ordinal_sortIndex)
        End With

        Return m_DirectoryPhotoGroup
    End Function

End Class
End Namespace
