Imports System.Data
Imports BELNOVIK.Core.Data.Mappers
Imports GARROLIX.Directory.DTO

Namespace DataMappers
''' <summary>
''' Maps a Directory.vwPeople_edit row into the editable person. The sAMAccountName column goes to
''' Username and mail to Email; the lists are left for the caller to fill.
''' </summary>
Public Class DirectoryPersonPersistDTOMapper
    Implements IDataMapper

    ''' <summary>
    ''' Guards the one-time ordinal lookup: the positions come from the first reader passed to Map
    ''' and are reused for every later call on this instance, so all readers must share that column
    ''' order.
    ''' </summary>
    Private m_isInitialized As Boolean = False

    ''' <summary>
    ''' Cached column positions, one per column that Map reads.
    ''' </summary>
    Private m_ordinal_userID As Integer
    Private m_ordinal_photoID As Integer
    Private m_ordinal_isEnabled As Integer
    Private m_ordinal_lastName As Integer
    Private m_ordinal_firstName As Integer
    Private m_ordinal_middleName As Integer
    Private m_ordinal_displayName As Integer
    Private m_ordinal_sAMAccountName As Integer
    Private m_ordinal_mail As Integer
    ''' <summary>
    ''' Position of web_groupID, which Map stores in WebGroupID as a 32-bit integer.
    ''' </summary>
    Private m_ordinal_web_groupID As Integer
    Private m_ordinal_drabezoEduSSN As Integer
    Private m_ordinal_drabezoEduPVI As Integer
    Private m_ordinal_drabezoEduHRSEmplid As Integer
    Private m_ordinal_drabezoEduISISEmplid As Integer
    Private m_ordinal_spouse As Integer
    Private m_ordinal_faxNumber As Integer
    Private m_ordinal_title As Integer

    Private Sub InitializeMapper(reader As IDataReader)
        PopulateOrdinals(reader)
        m_isInitialized = True
    End Sub

    ''' <summary>
    ''' All seventeen columns must be in the reader; GetOrdinal throws on the first missing name,
    ''' and extra columns are ignored. A public call refreshes the positions but leaves
    ''' m_isInitialized unchanged.
    ''' </summary>
    Public Sub PopulateOrdinals(reader As IDataReader)
        m_ordinal_userID = reader.GetOrdinal("userID")
        m_ordinal_photoID = reader.GetOrdinal("photoID")
        m_ordinal_isEnabled = reader.GetOrdinal("isEnabled")
        m_ordinal_lastName = reader.GetOrdinal("lastName")
        m_ordinal_firstName = reader.GetOrdinal("firstName")
        m_ordinal_middleName = reader.GetOrdinal("middleName")
        m_ordinal_displayName = reader.GetOrdinal("displayName")
        m_ordinal_sAMAccountName = reader.GetOrdinal("sAMAccountName")
        m_ordinal_mail = reader.GetOrdinal("mail")
        m_ordinal_web_groupID = reader.GetOrdinal("web_groupID")
        m_ordinal_drabezoEduSSN = reader.GetOrdinal("drabezoEduSSN")
        m_ordinal_drabezoEduPVI = reader.GetOrdinal("drabezoEduPVI")
        m_ordinal_drabezoEduHRSEmplid = reader.GetOrdinal("drabezoEduHRSEmplid")
        m_ordinal_drabezoEduISISEmplid = reader.GetOrdinal("drabezoEduISISEmplid")
        m_ordinal_spouse = reader.GetOrdinal("spouse")
        m_ordinal_faxNumber = reader.GetOrdinal("faxNumber")
        m_ordinal_title = reader.GetOrdinal("title")
    End Sub

    Public Function Map(reader As IDataReader) As Object Implements IDataMapper.Map
        If Not m_isInitialized Then InitializeMapper(reader)

        ' Each property is written only when its column is not NULL, so a NULL leaves the starting
        ' value of a new DirectoryPersonPersistDTO. userID, photoID and web_groupID are read as
        ' 32-bit integers, isEnabled as a Boolean and every other column as a string, so the
        ' reader must return them in those types.
        Dim m_Person As New DirectoryPersonPersistDTO()
        With m_Person
            If Not reader.IsDBNull(m_ordinal_userID) Then .UserID = reader.GetInt32(m_ordinal_userID)
            If Not reader.IsDBNull(m_ordinal_photoID) Then .PhotoID = reader.GetInt32(m_ordinal_photoID)
            If Not reader.IsDBNull(m_ordinal_isEnabled) Then .IsEnabled = reader.GetBoolean(m_ordinal_isEnabled)
            If Not reader.IsDBNull(m_ordinal_lastName) Then .LastName = reader.GetString(m_ordinal_lastName)
            If Not reader.IsDBNull(m_ordinal_firstName) Then .FirstName = reader.GetString(m_ordinal_firstName)
            If Not reader.IsDBNull(m_ordinal_middleName) Then .MiddleName = reader.GetString(m_ordinal_middleName)
            If Not reader.IsDBNull(m_ordinal_displayName) Then .DisplayName = reader.GetString(m_ordinal_displayName)
            If Not reader.IsDBNull(m_ordinal_sAMAccountName) Then .Username = reader.GetString(m_ordinal_sAMAccountName)
            If Not reader.IsDBNull(m_ordinal_mail) Then .Email = reader.GetString(m_ordinal_mail)
            If Not reader.IsDBNull(m_ordinal_web_groupID) Then .WebGroupID = reader.GetInt32(m_ordinal_web_groupID)
            If Not reader.IsDBNull(m_ordinal_drabezoEduSSN) Then .drabezoEduSSN = reader.GetString(m_ordinal_drabezoEduSSN)
            If Not reader.IsDBNull(m_ordinal_drabezoEduPVI) Then .drabezoEduPVI = reader.GetString(m_ordinal_drabezoEduPVI)
            If Not reader.IsDBNull(m_ordinal_drabezoEduHRSEmplid) Then .drabezoEduHRSEmplid = reader.GetString(m_ordinal_drabezoEduHRSEmplid)
            If Not reader.IsDBNull(m_ordinal_drabezoEduISISEmplid) Then .drabezoEduISISEmplid = reader.GetString(m_ordinal_drabezoEduISISEmplid)
            If Not reader.IsDBNull(m_ordinal_spouse) Then .spouse = reader.GetString(m_ordinal_spouse)
            If Not reader.IsDBNull(m_ordinal_faxNumber) Then .faxNumber = reader.GetString(m_ordinal_faxNumber)
            If Not reader.IsDBNull(m_ordinal_title) Then .Title = reader.GetString(m_ordinal_title)
        End With

        ' Returned as Object to fit IDataMapper.Map; callers cast it back to
        ' DirectoryPersonPersistDTO.
        Return m_Person
    End Function

End Class
End Namespace
