Imports System.Data
Imports BELNOVIK.Core.Data.Mappers


Namespace DataMappers
''' <summary>
''' This mapper turns one row of the full directory person query into a DirectoryPerson. Repeated
''' phone, address and affiliation slots arrive as numbered columns, and the mapper folds them into
''' lists. Ordinals are resolved once, on the first Map call.
''' </summary>
Public Class DirectoryPersonMapper
    Implements IDataMapper

    Private m_isInitialized As Boolean = False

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
    Private m_ordinal_faxNumber As Integer
    Private m_ordinal_personalWeb As Integer
    Private m_ordinal_narrative As Integer
    Private m_ordinal_interests As Integer
    Private m_ordinal_education As Integer
    Private m_ordinal_officeHours As Integer
    Private m_ordinal_onLeave As Integer
    Private m_ordinal_title As Integer
    ''' <summary>
    ''' Each list holds one ordinal per numbered slot, and index 0 corresponds to column suffix _1.
    ''' The lists only grow through Add, so PopulateOrdinals must run once per instance; the flag in
    ''' Map ensures that.
    ''' </summary>
    Private m_ordinal_office_phone As New List(Of Integer)
    Private m_ordinal_mobile_phone As Integer
    Private m_ordinal_web_group As Integer
    Private m_ordinal_aff_title As New List(Of Integer)
    Private m_ordinal_aff_org As New List(Of Integer)
    Private m_ordinal_office_addressline1 As New List(Of Integer)
    Private m_ordinal_office_addressline2 As New List(Of Integer)
    Private m_ordinal_office_city As New List(Of Integer)
    Private m_ordinal_office_state As New List(Of Integer)
    Private m_ordinal_office_postalcode As New List(Of Integer)

    Public Sub New()

    End Sub

    Private Sub InitializeMapper(reader As IDataReader)
        PopulateOrdinals(reader)
        m_isInitialized = True
    End Sub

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
        m_ordinal_web_group = reader.GetOrdinal("web_group")

        m_ordinal_mobile_phone = reader.GetOrdinal("mobile_phone")
        ' The slots are numbered from 1 in column names. With a total of 2, this adds
        ' office_city_1 and office_city_2 at list indexes 0 and 1. Every numbered column up to the
        ' total must exist in the result.
        For iAddress As Int16 = 1 To DirectoryConstants.TOTAL_OFFICE_ADDR
            m_ordinal_office_addressline1.Add(reader.GetOrdinal(String.Format("office_addressline1_{0}", iAddress)))
            m_ordinal_office_addressline2.Add(reader.GetOrdinal(String.Format("office_addressline2_{0}", iAddress)))
            m_ordinal_office_city.Add(reader.GetOrdinal(String.Format("office_city_{0}", iAddress)))
            m_ordinal_office_state.Add(reader.GetOrdinal(String.Format("office_state_{0}", iAddress)))
            m_ordinal_office_postalcode.Add(reader.GetOrdinal(String.Format("office_postalcode_{0}", iAddress)))
        Next

        For iPhone As Int16 = 1 To DirectoryConstants.TOTAL_OFFICE_PHONE
            m_ordinal_office_phone.Add(reader.GetOrdinal(String.Format("office_phone_{0}", iPhone)))
        Next

        ' The organization and title ordinals are added together, so both lists stay the same
        ' length and index-aligned.
        For iAff As Int16 = 1 To DirectoryConstants.TOTAL_AFFILIATIONS
            m_ordinal_aff_org.Add(reader.GetOrdinal(String.Format("aff_org_{0}", iAff)))
            m_ordinal_aff_title.Add(reader.GetOrdinal(String.Format("aff_title_{0}", iAff)))
        Next

        m_ordinal_title = reader.GetOrdinal("title")
        m_ordinal_narrative = reader.GetOrdinal("narrative")
        m_ordinal_interests = reader.GetOrdinal("interests")
        m_ordinal_education = reader.GetOrdinal("education")
        m_ordinal_officeHours = reader.GetOrdinal("officeHours")
        m_ordinal_onLeave = reader.GetOrdinal("onLeave")

    End Sub

    ''' <summary>
    ''' Map calls Add on OfficePhone, OfficeAddress and Affiliations, so a new DirectoryPerson must
    ''' already hold those collections.
    ''' </summary>
    Public Function Map(reader As IDataReader) As Object Implements IDataMapper.Map
        If Not m_isInitialized Then InitializeMapper(reader)

        Dim m_DirectoryPerson = New DirectoryPerson()
        With m_DirectoryPerson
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
            If Not reader.IsDBNull(m_ordinal_web_group) Then .WebGroup = reader.GetString(m_ordinal_web_group)

            ' These loops count from 0 to total minus 1 to index the lists that were filled from
            ' the 1-based column numbers.
            For iPhone As Int16 = 0 To (DirectoryConstants.TOTAL_OFFICE_PHONE - 1)
                If Not reader.IsDBNull(Me.m_ordinal_office_phone(iPhone)) Then
                    ' Null phone slots are skipped, so the list is compacted. If slot 1 is null
                    ' and slot 2 is set, the list has one entry.
                    .OfficePhone.Add(reader.GetString(Me.m_ordinal_office_phone(iPhone)))
                End If
            Next

            Dim addressLine1 As String = ""
            Dim addressLine2 As String = ""
            Dim addressCity As String = ""
            Dim addressState As String = ""
            Dim addressPostal As String = ""

            For iAddr As Int16 = 0 To (DirectoryConstants.TOTAL_OFFICE_ADDR - 1)
                ' The parts are reset for every slot so values from the previous address cannot
                ' carry into this one.
                addressLine1 = "" : addressLine2 = "" : addressCity = "" : addressState = "" : addressPostal = ""
                If Not reader.IsDBNull(Me.m_ordinal_office_addressline1(iAddr)) Then
                    addressLine1 = reader.GetString(m_ordinal_office_addressline1(iAddr))
                End If
                If Not reader.IsDBNull(Me.m_ordinal_office_addressline2(iAddr)) Then
                    addressLine2 = reader.GetString(m_ordinal_office_addressline2(iAddr))
                End If
                If Not reader.IsDBNull(Me.m_ordinal_office_city(iAddr)) Then
                    addressCity = reader.GetString(m_ordinal_office_city(iAddr))
                End If
                If Not reader.IsDBNull(Me.m_ordinal_office_state(iAddr)) Then
                    addressState = reader.GetString(m_ordinal_office_state(iAddr))
                End If
                If Not reader.IsDBNull(Me.m_ordinal_office_postalcode(iAddr)) Then
                    addressPostal = reader.GetString(m_ordinal_office_postalcode(iAddr))
                End If

                If Not String.IsNullOrEmpty(addressLine1) And Not String.IsNullOrEmpty(addressCity) And Not String.IsNullOrEmpty(addressState) And Not String.IsNullOrEmpty(addressPostal) Then
                    .OfficeAddress.Add(New DirectoryAddress(addressLine1, addressLine2, addressCity, addressState, addressPostal))
                End If
            Next

            If Not reader.IsDBNull(m_ordinal_mobile_phone) Then .MobilePhone = reader.GetString(m_ordinal_mobile_phone)

            Dim title As String = ""
            Dim org As String = ""
            ' An affiliation is added only when both its title and its organization are non-empty.
            ' A title without an organization is discarded.
            For iAff As Int16 = 0 To (DirectoryConstants.TOTAL_AFFILIATIONS - 1)
                title = "" : org = ""
                If Not reader.IsDBNull(Me.m_ordinal_aff_title(iAff)) Then title = reader.GetString(m_ordinal_aff_title(iAff))
                If Not reader.IsDBNull(Me.m_ordinal_aff_org(iAff)) Then org = reader.GetString(m_ordinal_aff_org(iAff))

                If Not String.IsNullOrEmpty(title) And Not String.IsNullOrEmpty(org) Then
                    .Affiliations.Add(New Affiliation(title, org))
                End If
            Next

            If Not reader.IsDBNull(m_ordinal_title) Then .Title = reader.GetString(m_ordinal_title)
            If Not reader.IsDBNull(m_ordinal_narrative) Then .Narrative = reader.GetString(m_ordinal_narrative)
            If Not reader.IsDBNull(m_ordinal_interests) Then .Interests = reader.GetString(m_ordinal_interests)
            If Not reader.IsDBNull(m_ordinal_education) Then .Education = reader.GetString(m_ordinal_education)
            If Not reader.IsDBNull(m_ordinal_officeHours) Then .OfficeHours = reader.GetString(m_ordinal_officeHours)
            ' OnLeave is read as a string, so the column must have a string type.
            If Not reader.IsDBNull(m_ordinal_onLeave) Then .OnLeave = reader.GetString(m_ordinal_onLeave)

        End With

        Return m_DirectoryPerson
    End Function

End Class
End Namespace
