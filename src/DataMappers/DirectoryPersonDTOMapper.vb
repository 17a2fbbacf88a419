' Maps one wide reader row into a DirectoryPerson, including office phones, office addresses and
' affiliations spread across numbered columns. The first Map call caches every column position. It
' uses the TOTAL_OFFICE_PHONE, TOTAL_OFFICE_ADDR and TOTAL_AFFILIATIONS constants to decide how
' many numbered columns of each kind must exist. Map then walks the same counts to rebuild the
' lists. A null scalar column leaves its property untouched, while a numbered slot is added only
' when filled, so the resulting lists contain no empty placeholders.
Imports GARROLIX.Directory.DirectoryConstants
Imports GARROLIX.Directory.DTO
Imports GARROLIX.Directory.DataMappers
Imports System.Data
Imports BELNOVIK.Core.Data.Mappers

Namespace DataMappers

    Public Class DirectoryPersonDTOMapper
        Implements IDataMapper

        Private m_isInitialized As Boolean = False

        Private m_ordinal_userID As Int32

        Private m_ordinal_photoID As Int32
        Private m_ordinal_showPhoto As Int32
        Private m_ordinal_showEmail As Int32
        Private m_ordinal_lastName As Int32
        Private m_ordinal_firstName As Int32
        Private m_ordinal_middleName As Int32
        Private m_ordinal_displayName As Int32
        Private m_ordinal_sAMAccountName As Int32
        Private m_ordinal_mail As Int32
        Private m_ordinal_faxNumber As Int32
        Private m_ordinal_personalWeb As Int32


        ''' <summary>
        ''' Each list holds one position per numbered slot: index 0 holds the column ending in _1,
        ''' index 1 the column ending in _2, and so on.
        ''' </summary>
        Private m_ordinal_office_phone As New List(Of Int32)
        Private m_ordinal_aff_title As New List(Of Int32)
        Private m_ordinal_aff_org As New List(Of Int32)

        ''' <summary>
        ''' The five address lists are filled in the same loop, so index i in each of them belongs
        ''' to the same address slot.
        ''' </summary>
        Private m_ordinal_office_addressline1 As New List(Of Int32)
        Private m_ordinal_office_addressline2 As New List(Of Int32)
        Private m_ordinal_office_city As New List(Of Int32)
        Private m_ordinal_office_state As New List(Of Int32)
        Private m_ordinal_office_postalcode As New List(Of Int32)

        Private m_ordinal_title As Int32
        Private m_ordinal_narrative As Int32
        Private m_ordinal_interests As Int32
        Private m_ordinal_education As Int32
        Private m_ordinal_officeHours As Int32
        Private m_ordinal_onLeave As Int32

        Private Sub InitializeMapper(ByVal reader As IDataReader)
            ' Initialize the ordinals.
            PopulateOrdinals(reader)
            ' Do not perform any additional setup unless necessary and known to be cross-platform/cross-database compatible.
            m_isInitialized = True
        End Sub
        ''' <summary>
        ''' Column names count from 1 while the lists count from 0. If TOTAL_OFFICE_ADDR were 2,
        ''' this would look up office_city_1 and office_city_2 and store them at list indices 0 and
        ''' 1. Every numbered column up to each total must exist, or GetOrdinal throws.
        ''' </summary>
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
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

            ' The lists are appended to and never cleared, so a second call adds positions after
            ' the first set. Map reads only indices 0 to total minus 1, which are those from the
            ' first call.
            For ctr As Int16 = 1 To TOTAL_OFFICE_ADDR
                m_ordinal_office_addressline1.Add(reader.GetOrdinal(String.Format("office_addressline1_{0}", ctr)))
                m_ordinal_office_addressline2.Add(reader.GetOrdinal(String.Format("office_addressline2_{0}", ctr)))
                m_ordinal_office_city.Add(reader.GetOrdinal(String.Format("office_city_{0}", ctr)))
                m_ordinal_office_state.Add(reader.GetOrdinal(String.Format("office_state_{0}", ctr)))
                m_ordinal_office_postalcode.Add(reader.GetOrdinal(String.Format("office_postalcode_{0}", ctr)))
            Next ctr

            For ctr As Int16 = 1 To TOTAL_OFFICE_PHONE
                m_ordinal_office_phone.Add(reader.GetOrdinal(String.Format("office_phone_{0}", ctr)))
            Next ctr

            For ctr As Int16 = 1 To TOTAL_AFFILIATIONS
                m_ordinal_aff_org.Add(reader.GetOrdinal(String.Format("aff_org_{0}", ctr)))
                m_ordinal_aff_title.Add(reader.GetOrdinal(String.Format("aff_title_{0}", ctr)))
            Next ctr

            m_ordinal_title = reader.GetOrdinal("title")

            m_ordinal_narrative = reader.GetOrdinal("narrative")
            m_ordinal_interests = reader.GetOrdinal("interests")
            m_ordinal_education = reader.GetOrdinal("education")
            m_ordinal_officeHours = reader.GetOrdinal("officeHours")
            m_ordinal_onLeave = reader.GetOrdinal("onLeave")

        End Sub

        Public Function Map(ByVal reader As IDataReader) As Object Implements IDataMapper.Map
            ' Initialize the mapper before first use.
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim object_DirectoryPerson As New DirectoryPerson()

            With object_DirectoryPerson
                ' Null scalar columns are skipped, so each such property keeps the value the new
                ' DirectoryPerson started with.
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


                ' Only the null check filters phones, so an empty string is still added. A null
                ' slot is skipped without a placeholder: with slot 1 null and slot 2 set,
                ' OfficePhone gets a single entry.
                For ctr As Int32 = 0 To TOTAL_OFFICE_PHONE - 1
                    If Not reader.IsDBNull(m_ordinal_office_phone(ctr)) Then .OfficePhone.Add(reader.GetString(m_ordinal_office_phone(ctr)))
                Next ctr

                Dim addr1 As String = ""
                Dim addr2 As String = ""
                Dim city As String = ""
                Dim state As String = ""
                Dim postalcode As String = ""
                ' The five locals are reset at the top of each pass, so a slot with null columns
                ' cannot inherit text read for the previous slot.
                For ctr As Int32 = 0 To TOTAL_OFFICE_ADDR - 1
                    addr1 = ""
                    addr2 = ""
                    city = ""
                    state = ""
                    postalcode = ""
                    If Not reader.IsDBNull(m_ordinal_office_addressline1(ctr)) Then addr1 = reader.GetString(m_ordinal_office_addressline1(ctr))
                    If Not reader.IsDBNull(m_ordinal_office_addressline2(ctr)) Then addr2 = reader.GetString(m_ordinal_office_addressline2(ctr))
                    If Not reader.IsDBNull(m_ordinal_office_city(ctr)) Then city = reader.GetString(m_ordinal_office_city(ctr))
                    If Not reader.IsDBNull(m_ordinal_office_state(ctr)) Then state = reader.GetString(m_ordinal_office_state(ctr))
                    If Not reader.IsDBNull(m_ordinal_office_postalcode(ctr)) Then postalcode = reader.GetString(m_ordinal_office_postalcode(ctr))

                    ' A slot becomes an address only when its first line, city, state and postal
                    ' code are non-empty; the second line is optional.
                    If Not String.IsNullOrEmpty(addr1) And Not String.IsNullOrEmpty(city) And Not String.IsNullOrEmpty(state) And Not String.IsNullOrEmpty(postalcode) Then
                        ' Addresses are appended in slot order, so a skipped slot moves every
                        ' later address down one index in OfficeAddress.
                        .OfficeAddress.Add(New DirectoryAddress(addr1, addr2, city, state, postalcode))
                    End If
                Next ctr

                Dim title As String = ""
                Dim org As String = ""


                ' An affiliation is kept only when both its title and organisation are non-empty.
                ' A slot missing either is dropped entirely, and kept ones stay in slot order.
                For ctr As Int32 = 0 To TOTAL_AFFILIATIONS - 1
                    title = ""
                    org = ""
                    If Not reader.IsDBNull(m_ordinal_aff_title(ctr)) Then title = reader.GetString(m_ordinal_aff_title(ctr))
                    If Not reader.IsDBNull(m_ordinal_aff_org(ctr)) Then org = reader.GetString(m_ordinal_aff_org(ctr))
                    If Not String.IsNullOrEmpty(title) And Not String.IsNullOrEmpty(org) Then
                        .Affiliations.Add(New Affiliation(title, org))
                    End If
                Next ctr

                ' These single-value columns follow the same rule as the scalars above: a null
                ' value leaves the property as the new object set it. onLeave is read as text
                ' rather than as a Boolean.
                If Not reader.IsDBNull(m_ordinal_title) Then .Title = reader.GetString(m_ordinal_title)

                If Not reader.IsDBNull(m_ordinal_narrative) Then .Narrative = reader.GetString(m_ordinal_narrative)
                If Not reader.IsDBNull(m_ordinal_interests) Then .Interests = reader.GetString(m_ordinal_interests)
                If Not reader.IsDBNull(m_ordinal_education) Then .Education = reader.GetString(m_ordinal_education)
                If Not reader.IsDBNull(m_ordinal_officeHours) Then .OfficeHours = reader.GetString(m_ordinal_officeHours)
                If Not reader.IsDBNull(m_ordinal_onLeave) Then .OnLeave = reader.GetString(m_ordinal_onLeave)

            End With

            Return object_DirectoryPerson

        End Function

    End Class

End Namespace
