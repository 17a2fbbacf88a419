Imports System.Data
Imports BELNOVIK.Core.Data.Mappers

Namespace DataMappers
''' <summary>
''' This mapper builds a WebLinkDTO from one row of the user web-link query. It resolves the
''' ordinals on the first Map call and reuses them for every later row.
''' </summary>
Public Class WebInformationLinkDTOMapper
    Implements IDataMapper

    Private m_isInitialized As Boolean = False

    Private m_ordinal_linkID As Integer
    Private m_ordinal_userID As Integer
    Private m_ordinal_extra As Integer
    Private m_ordinal_linkText As Integer
    Private m_ordinal_link As Integer
    Private m_ordinal_sortIndex As Integer
    Private m_ordinal_tmAdd As Integer

    Public Sub New()

    End Sub

    Private Sub InitializeMapper(reader As IDataReader)
        PopulateOrdinals(reader)
        m_isInitialized = True
    End Sub

    ''' <summary>
    ''' The query must return all seven columns, including tmAdd, because GetOrdinal throws for any
    ''' missing name.
    ''' </summary>
    Public Sub PopulateOrdinals(reader As IDataReader)
        m_ordinal_linkID = reader.GetOrdinal("linkID")
        m_ordinal_userID = reader.GetOrdinal("userID")
        m_ordinal_extra = reader.GetOrdinal("extra")
        m_ordinal_linkText = reader.GetOrdinal("linkText")
        m_ordinal_link = reader.GetOrdinal("link")
        m_ordinal_sortIndex = reader.GetOrdinal("sortIndex")
        m_ordinal_tmAdd = reader.GetOrdinal("tmAdd")
    End Sub

    ''' <summary>
    ''' Each property is set only when its column is non-null, so missing values keep WebLinkDTO's
    ''' defaults. linkID and userID must be 32-bit integers and sortIndex must be 16-bit, to match
    ''' the typed getters.
    ''' </summary>
    Public Function Map(reader As IDataReader) As Object Implements IDataMapper.Map
        If Not m_isInitialized Then InitializeMapper(reader)

        Dim m_WebLink As WebLinkDTO = New WebLinkDTO()
        With m_WebLink
            If Not reader.IsDBNull(m_ordinal_linkID) Then .linkID = reader.GetInt32(m_ordinal_linkID)
            If Not reader.IsDBNull(m_ordinal_userID) Then .userID = reader.GetInt32(m_ordinal_userID)
            If Not reader.IsDBNull(m_ordinal_extra) Then .extra = reader.GetString(m_ordinal_extra)
            If Not reader.IsDBNull(m_ordinal_linkText) Then .linkText = reader.GetString(m_ordinal_linkText)
            If Not reader.IsDBNull(m_ordinal_link) Then .link = reader.GetString(m_ordinal_link)
            If Not reader.IsDBNull(m_ordinal_sortIndex) Then .sortIndex = reader.GetInt16(m_ordinal_sortIndex)
        End With

        Return m_WebLink
    End Function

End Class
End Namespace
