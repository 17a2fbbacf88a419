Imports System.Data
Imports BELNOVIK.Core.Data.Mappers

Namespace DataMappers
''' <summary>
''' Maps the person columns of a Directory.vwPeople row. The office is the first line of address
''' slot 1 and the phone is office phone slot 1; Media is left for the caller to fill.
''' </summary>
Public Class DirectoryPersonMediaMapper
    Implements IDataMapper

    ''' <summary>
    ''' Map caches the column positions from the first reader it gets, so one instance serves only
    ''' readers with the same column order.
    ''' </summary>
    Private m_isInitialized As Boolean = False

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
    ''' Only the _1 columns are read, so any further address or phone slots in the row are ignored.
    ''' </summary>
    Private m_ordinal_office_addressline1 As Integer
    Private m_ordinal_office_phone As Integer

    Private Sub InitializeMapper(reader As IDataReader)
        PopulateOrdinals(reader)
        m_isInitialized = True
    End Sub

    ''' <summary>
    ''' Each of the eleven names must be in the result, because GetOrdinal throws on a missing one.
    ''' Calling this directly re-reads the positions without touching m_isInitialized.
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
        m_ordinal_office_addressline1 = reader.GetOrdinal("office_addressline1_1")
        m_ordinal_office_phone = reader.GetOrdinal("office_phone_1")
    End Sub

    Public Function Map(reader As IDataReader) As Object Implements IDataMapper.Map
        If Not m_isInitialized Then InitializeMapper(reader)

        ' Every property is set only for a non-NULL column; otherwise it keeps the new object's
        ' starting value. userID and photoID are read as 32-bit integers, isEnabled as a Boolean
        ' and the rest as strings.
        Dim m_DirectoryPerson As New DirectoryPersonMedia()
        With m_DirectoryPerson
            If Not reader.IsDBNull(m_ordinal_userID) Then .UserID = reader.GetInt32(m_ordinal_userID)
            If Not reader.IsDBNull(m_ordinal_photoID) Then .PhotoID = reader.GetInt32(m_ordinal_photoID)
            If Not reader.IsDBNull(m_ordinal_isEnabled) Then .IsEnabled = reader.GetBoolean(m_ordinal_isEnabled)
            If Not reader.IsDBNull(m_ordinal_lastName) Then .LastName = reader.GetString(m_ordinal_lastName)
            If Not reader.IsDBNull(m_ordinal_firstName) Then .FirstName = reader.GetString(m_ordinal_firstName)
            If Not reader.IsDBNull(m_ordinal_middleName) Then .MiddleName = reader.GetString(m_ordinal_middleName)
            If Not reader.IsDBNull(m_ordinal_displayName) Then .DisplayName = reader.GetString(m_ordinal_displayName)
            If Not reader.IsDBNull(m_ordinal_sAMAccountName) Then .sAMAccountName = reader.GetString(m_ordinal_sAMAccountName)
            If Not reader.IsDBNull(m_ordinal_mail) Then .Email = reader.GetString(m_ordinal_mail)
            ' A person with no address in slot 1 gets a NULL here and OfficeAddress stays at its
            ' starting value; the phone on the next line works the same way.
            If Not reader.IsDBNull(m_ordinal_office_addressline1) Then .OfficeAddress = reader.GetString(m_ordinal_office_addressline1)
            If Not reader.IsDBNull(m_ordinal_office_phone) Then .OfficePhone = reader.GetString(m_ordinal_office_phone)
        End With

        ' Returned as Object; callers cast it to DirectoryPersonMedia.
        Return m_DirectoryPerson
    End Function

End Class
End Namespace
