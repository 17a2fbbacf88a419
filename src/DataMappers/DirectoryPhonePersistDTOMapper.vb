Imports System.Data
Imports BELNOVIK.Core.Data.Mappers

Namespace DataMappers
''' <summary>
''' Maps a Directory.phoneNumbers row: phoneNumberID, phoneNumberTypeID and number.
''' </summary>
Public Class DirectoryPhonePersistDTOMapper
    Implements IDataMapper

    ''' <summary>
    ''' Column positions are looked up once, from the first reader Map receives, and reused for
    ''' every later row and reader.
    ''' </summary>
    Private m_isInitialized As Boolean = False

    Private m_ordinal_phoneNumberID As Integer
    Private m_ordinal_phoneNumberTypeID As Integer
    Private m_ordinal_number As Integer

    Private Sub InitializeMapper(reader As IDataReader)
        PopulateOrdinals(reader)
        m_isInitialized = True
    End Sub

    ''' <summary>
    ''' The reader must have all three columns; GetOrdinal throws on a missing name.
    ''' </summary>
    Public Sub PopulateOrdinals(reader As IDataReader)
        m_ordinal_phoneNumberID = reader.GetOrdinal("phoneNumberID")
        m_ordinal_phoneNumberTypeID = reader.GetOrdinal("phoneNumberTypeID")
        m_ordinal_number = reader.GetOrdinal("number")
    End Sub

    Public Function Map(reader As IDataReader) As Object Implements IDataMapper.Map
        If Not m_isInitialized Then InitializeMapper(reader)

        ' A NULL column leaves its field at the new DTO's starting value; phoneNumberID is read as
        ' a 32-bit integer, phoneNumberTypeID as a 16-bit one and number as a string.
        Dim m_Phone As New DirectoryPhonePersistDTO()
        With m_Phone
            If Not reader.IsDBNull(m_ordinal_phoneNumberID) Then .phoneNumberID = reader.GetInt32(m_ordinal_phoneNumberID)
            If Not reader.IsDBNull(m_ordinal_phoneNumberTypeID) Then .phoneNumberTypeID = reader.GetInt16(m_ordinal_phoneNumberTypeID)
            If Not reader.IsDBNull(m_ordinal_number) Then .number = reader.GetString(m_ordinal_number)
        End With

        Return m_Phone
    End Function

End Class
End Namespace
