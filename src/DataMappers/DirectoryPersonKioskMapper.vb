Imports System.Data
Imports BELNOVIK.Core.Data.Mappers


Namespace DataMappers
''' <summary>
''' This mapper turns one row of a kiosk person query into a DirectoryPersonKiosk. Column ordinals
''' are resolved on the first Map call and then reused, so one instance should only map rows that
''' share the same column layout.
''' </summary>
Public Class DirectoryPersonKioskMapper
    Implements IDataMapper

    ''' <summary>
    ''' This flag stays False until the first Map call, which resolves the ordinals once for every
    ''' later row.
    ''' </summary>
    Private m_isInitialized As Boolean = False

    ''' <summary>
    ''' These fields cache each column's position, so per-row reads skip name lookups.
    ''' </summary>
    Private m_ordinal_userID As Integer
    Private m_ordinal_photoID As Integer
    Private m_ordinal_showPhoto As Integer
    Private m_ordinal_showEmail As Integer
    Private m_ordinal_lastName As Integer
    Private m_ordinal_firstName As Integer
    Private m_ordinal_middleName As Integer
    Private m_ordinal_displayName As Integer
    Private m_ordinal_sAMAccountName As Integer
    Private m_ordinal_mail As Integer
    Private m_ordinal_office_phone As Integer
    Private m_ordinal_office_city As Integer
    Private m_ordinal_office_state As Integer
    Private m_ordinal_office_postalcode As Integer
    Private m_ordinal_office_addressline1 As Integer
    Private m_ordinal_office_addressline2 As Integer

    Public Sub New()

    End Sub

    Private Sub InitializeMapper(reader As IDataReader)
        PopulateOrdinals(reader)
        m_isInitialized = True
    End Sub

    ''' <summary>
    ''' GetOrdinal throws when a column is absent, so the query must return every named column, even
    ''' ones that are always null. Only the first office slot, with the _1 suffix, is read here.
    ''' Calling this directly refreshes the ordinals but leaves the flag as it was.
    ''' </summary>
    Public Sub PopulateOrdinals(reader As IDataReader)
        m_ordinal_userID = reader.GetOrdinal("userID")
        m_ordinal_photoID = reader.GetOrdinal("photoID")
        m_ordinal_showPhoto = reader.GetOrdinal("showPhoto")
        m_ordinal_showEmail = reader.GetOrdinal("showEmail")
        m_ordinal_lastName = reader.GetOrdinal("lastName")
        m_ordinal_firstName = reader.GetOrdinal("firstName")
        m_ordinal_middleName = reader.GetOrdinal("middleName")
        m_ordinal_displayName = reader.GetOrdinal("displayName")
        m_ordinal_sAMAccountName = reader.GetOrdinal("sAMAccountName")
        m_ordinal_mail = reader.GetOrdinal("mail")

        m_ordinal_office_phone = reader.GetOrdinal("office_phone_1")
        m_ordinal_office_city = reader.GetOrdinal("office_city_1")
        m_ordinal_office_state = reader.GetOrdinal("office_state_1")
        m_ordinal_office_postalcode = reader.GetOrdinal("office_postalcode_1")
        m_ordinal_office_addressline1 = reader.GetOrdinal("office_addressline1_1")
        m_ordinal_office_addressline2 = reader.GetOrdinal("office_addressline2_1")
    End Sub

    Public Function Map(reader As IDataReader) As Object Implements IDataMapper.Map
        ' Because of this lazy setup, the first row's reader decides the ordinals used for every
        ' later row.
        If Not m_isInitialized Then InitializeMapper(reader)

        Dim m_DirectoryPerson = New DirectoryPersonKiosk()
        With m_DirectoryPerson
            ' Each field is set only when its column is non-null, so null columns leave the
            ' property at its default value.
            If Not reader.IsDBNull(m_ordinal_userID) Then .UserID = reader.GetInt32(m_ordinal_userID)
            If Not reader.IsDBNull(m_ordinal_photoID) Then .PhotoID = reader.GetInt32(m_ordinal_photoID)
            If Not reader.IsDBNull(m_ordinal_showPhoto) Then .ShowPhoto = reader.GetBoolean(m_ordinal_showPhoto)
            If Not reader.IsDBNull(m_ordinal_showEmail) Then .ShowEmail = reader.GetBoolean(m_ordinal_showEmail)
            If Not reader.IsDBNull(m_ordinal_lastName) Then .LastName = reader.GetString(m_ordinal_lastName)
            If Not reader.IsDBNull(m_ordinal_firstName) Then .FirstName = reader.GetString(m_ordinal_firstName)
            If Not reader.IsDBNull(m_ordinal_middleName) Then .MiddleName = reader.GetString(m_ordinal_middleName)
            If Not reader.IsDBNull(m_ordinal_displayName) Then .DisplayName = reader.GetString(m_ordinal_displayName)
            If Not reader.IsDBNull(m_ordinal_sAMAccountName) Then .sAMAccountName = reader.GetString(m_ordinal_sAMAccountName)
            If Not reader.IsDBNull(m_ordinal_mail) Then .Email = reader.GetString(m_ordinal_mail)

            ' The kiosk view keeps a single office phone as one string.
            If Not reader.IsDBNull(Me.m_ordinal_office_phone) Then
                .OfficePhone = reader.GetString(m_ordinal_office_phone)
            End If

            ' Each address part starts as "", so null columns become empty strings instead of
            ' Nothing.
            Dim addressLine1 = "" : Dim addressLine2 As String = "" : Dim addressCity As String = "" : Dim addressState As String = "" : Dim addressPostal As String = ""
            If Not reader.IsDBNull(Me.m_ordinal_office_addressline1) Then addressLine1 = reader.GetString(m_ordinal_office_addressline1)
            If Not reader.IsDBNull(Me.m_ordinal_office_addressline2) Then addressLine2 = reader.GetString(m_ordinal_office_addressline2)
            If Not reader.IsDBNull(Me.m_ordinal_office_city) Then addressCity = reader.GetString(m_ordinal_office_city)
            If Not reader.IsDBNull(Me.m_ordinal_office_state) Then addressState = reader.GetString(m_ordinal_office_state)
            If Not reader.IsDBNull(Me.m_ordinal_office_postalcode) Then addressPostal = reader.GetString(m_ordinal_office_postalcode)

            ' An address object is always attached, even when every part is empty. The full
            ' directory mapper instead drops incomplete addresses.
            .OfficeAddress = New DirectoryAddress(addressLine1, addressLine2, addressCity, addressState, addressPostal)

        End With

        Return m_DirectoryPerson
    End Function

End Class
End Namespace
