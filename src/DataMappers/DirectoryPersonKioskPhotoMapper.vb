Imports System.Data
Imports BELNOVIK.Core.Data.Mappers


Namespace DataMappers
''' <summary>
''' This mapper reads only the four columns a kiosk photo entry needs, and resolves their ordinals
''' on the first Map call.
''' </summary>
Public Class DirectoryPersonKioskPhotoMapper
    Implements IDataMapper

    Private m_isInitialized As Boolean = False

    Private m_ordinal_userID As Integer
    Private m_ordinal_photoID As Integer
    Private m_ordinal_showPhoto As Integer
    Private m_ordinal_displayName As Integer

    Public Sub New()

    End Sub

    Private Sub InitializeMapper(reader As IDataReader)
        PopulateOrdinals(reader)
        m_isInitialized = True
    End Sub

    ''' <summary>
    ''' The query must return all four columns, because GetOrdinal throws on a missing one.
    ''' </summary>
    Public Sub PopulateOrdinals(reader As IDataReader)
        m_ordinal_userID = reader.GetOrdinal("userID")
        m_ordinal_photoID = reader.GetOrdinal("photoID")
        m_ordinal_showPhoto = reader.GetOrdinal("showPhoto")
        m_ordinal_displayName = reader.GetOrdinal("displayName")
    End Sub

    ''' <summary>
    ''' Null columns are skipped, so those properties keep their defaults. The photoID column must
    ''' be an Int32 and showPhoto must be a Boolean, or the typed getters throw.
    ''' </summary>
    Public Function Map(reader As IDataReader) As Object Implements IDataMapper.Map
        If Not m_isInitialized Then InitializeMapper(reader)

        Dim m_DirectoryPersonPhoto = New DirectoryPersonKioskPhoto()
        With m_DirectoryPersonPhoto
            If Not reader.IsDBNull(m_ordinal_userID) Then .UserID = reader.GetInt32(m_ordinal_userID)
            If Not reader.IsDBNull(m_ordinal_photoID) Then .PhotoID = reader.GetInt32(m_ordinal_photoID)
            If Not reader.IsDBNull(m_ordinal_showPhoto) Then .ShowPhoto = reader.GetBoolean(m_ordinal_showPhoto)
            If Not reader.IsDBNull(m_ordinal_displayName) Then .DisplayName = reader.GetString(m_ordinal_displayName)
        End With

        Return m_DirectoryPersonPhoto
    End Function

End Class
End Namespace
