' Builds a WebGradPersonPersistDTO from one data reader row: identity and name columns, photo and
' e-mail flags, profile text, and job market and degree fields. Map calls InitializeMapper on its
' first use, which asks PopulateOrdinals to turn each column name into a position. Those positions
' stay cached for the life of the instance, and every later row is read by position. A column
' holding NULL is skipped, leaving that property as the new DTO starts out. Unlike
' WebGradPersonMapper it neither needs nor reads web_group, degree_descr or degree_sortIndex, so
' it also works on a result set without them.
Imports System.Data.Common
Imports BELNOVIK.Core.DomainModel
Imports GARROLIX.Directory.DTO

Namespace DataMappers

    Public Class WebGradPersonPersistDTOMapper
        Implements BELNOVIK.Core.Data.Mappers.IDataMapper

        ''' <summary>
        ''' Set only once PopulateOrdinals has resolved every name. A missing column makes the first
        ''' Map call fail and the next one try the lookup again.
        ''' </summary>
        Private m_isInitialized As Boolean

        ''' <summary>
        ''' Positions are zero-based and tied to the first reader seen; e.g. a reader with userID at
        ''' 0 and lastName at 1 makes every later row read UserID from column 0 and LastName from
        ''' column 1.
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

        Private m_ordinal_interests As Integer
        Private m_ordinal_personalWeb As Integer
        Private m_ordinal_education As Integer

        Private m_ordinal_list_jobmarket As Integer
        Private m_ordinal_degreeID As Integer
        Private m_ordinal_advisors As Integer
        Private m_ordinal_jobmarket_paper_title As Integer
        Private m_ordinal_jobmarket_paper_link As Integer
        Private m_ordinal_jobmarket_approval As Integer

        Public Sub New()
            MyBase.New()
            m_isInitialized = False
        End Sub
        Private Sub InitializeMapper(ByVal reader As System.Data.IDataReader)
            PopulateOrdinals(reader)
            m_isInitialized = True
        End Sub
        ''' <summary>
        ''' Can be called directly to resolve positions against another reader. It leaves
        ''' m_isInitialized untouched, so Map still runs its own lookup on its first call.
        ''' </summary>
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_userID = reader.GetOrdinal("userID")

            m_ordinal_lastName = reader.GetOrdinal("lastName")
            m_ordinal_firstName = reader.GetOrdinal("firstName")
            m_ordinal_middleName = reader.GetOrdinal("middleName")
            m_ordinal_displayName = reader.GetOrdinal("displayName")
            m_ordinal_sAMAccountName = reader.GetOrdinal("sAMAccountName")
            m_ordinal_mail = reader.GetOrdinal("mail")

            m_ordinal_photoID = reader.GetOrdinal("photoID")
            m_ordinal_showPhoto = reader.GetOrdinal("showPhoto")
            m_ordinal_showEmail = reader.GetOrdinal("showEmail")

            m_ordinal_interests = reader.GetOrdinal("interests")
            m_ordinal_personalWeb = reader.GetOrdinal("personalWeb")
            m_ordinal_education = reader.GetOrdinal("education")

            m_ordinal_list_jobmarket = reader.GetOrdinal("list_jobmarket")
            m_ordinal_degreeID = reader.GetOrdinal("degreeID")
            m_ordinal_advisors = reader.GetOrdinal("advisors")
            m_ordinal_jobmarket_paper_title = reader.GetOrdinal("jobmarket_paper_title")
            m_ordinal_jobmarket_paper_link = reader.GetOrdinal("jobmarket_paper_link")
            m_ordinal_jobmarket_approval = reader.GetOrdinal("jobmarket_approval")

        End Sub
        ''' <summary>
        ''' Reads only the reader's current row. The caller advances the reader and calls Map once
        ''' per row, getting a new DTO each time.
        ''' </summary>
        Public Overloads Function Map(ByVal reader As System.Data.IDataReader) As Object Implements BELNOVIK.Core.Data.Mappers.IDataMapper.Map
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim gradPerson As New WebGradPersonPersistDTO
            With gradPerson
                If Not reader.IsDBNull(m_ordinal_userID) Then
                    .UserID = reader.GetInt32(m_ordinal_userID)
                End If

                If Not reader.IsDBNull(m_ordinal_lastName) Then
                    .LastName = reader.GetString(m_ordinal_lastName)
                End If
                If Not reader.IsDBNull(m_ordinal_firstName) Then
                    .FirstName = reader.GetString(m_ordinal_firstName)
                End If
                If Not reader.IsDBNull(m_ordinal_middleName) Then
                    .MiddleName = reader.GetString(m_ordinal_middleName)
                End If
                If Not reader.IsDBNull(m_ordinal_displayName) Then
                    .DisplayName = reader.GetString(m_ordinal_displayName)
                End If
                If Not reader.IsDBNull(m_ordinal_sAMAccountName) Then
                    ' The sAMAccountName column fills Username on this DTO.
                    .Username = reader.GetString(m_ordinal_sAMAccountName)
                End If

                If Not reader.IsDBNull(m_ordinal_interests) Then
                    ' The interests column fills Fields.
                    .Fields = reader.GetString(m_ordinal_interests)
                End If
                If Not reader.IsDBNull(m_ordinal_personalWeb) Then
                    .personalWeb = reader.GetString(m_ordinal_personalWeb)
                End If
                If Not reader.IsDBNull(m_ordinal_education) Then
                    .Education = reader.GetString(m_ordinal_education)
                End If

                If Not reader.IsDBNull(m_ordinal_mail) Then
                    .Email = reader.GetString(m_ordinal_mail)
                End If

                If Not reader.IsDBNull(m_ordinal_photoID) Then
                    ' photoID is read as a 32-bit integer, while degreeID and jobmarket_approval
                    ' further down are read as 16-bit integers. Each column's stored type must
                    ' match its getter.
                    .PhotoID = reader.GetInt32(m_ordinal_photoID)
                End If

                If Not reader.IsDBNull(m_ordinal_personalWeb) Then
                    .personalWeb = reader.GetString(m_ordinal_personalWeb)
                End If

                If Not reader.IsDBNull(m_ordinal_showPhoto) Then
                    ' showPhoto and showEmail must come back as booleans for GetBoolean.
                    .showPhoto = reader.GetBoolean(m_ordinal_showPhoto)
                End If
                If Not reader.IsDBNull(m_ordinal_showEmail) Then
                    .showEmail = reader.GetBoolean(m_ordinal_showEmail)
                End If

                If Not reader.IsDBNull(m_ordinal_list_jobmarket) Then
                    ' The job market flags and texts are copied only when non-NULL, so a person
                    ' with no job market data keeps the DTO's starting values for all of them.
                    .ListOnJobMarketSite = reader.GetBoolean(m_ordinal_list_jobmarket)
                End If

                If Not reader.IsDBNull(m_ordinal_degreeID) Then
                    .DegreeID = reader.GetInt16(m_ordinal_degreeID)
                End If
                If Not reader.IsDBNull(m_ordinal_advisors) Then
                    .Advisors = reader.GetString(m_ordinal_advisors)
                End If
                If Not reader.IsDBNull(m_ordinal_jobmarket_paper_title) Then
                    .JobMarketPaperTitle = reader.GetString(m_ordinal_jobmarket_paper_title)
                End If
                If Not reader.IsDBNull(m_ordinal_jobmarket_paper_link) Then
                    .JobMarketPaperLink = reader.GetString(m_ordinal_jobmarket_paper_link)
                End If
                If Not reader.IsDBNull(m_ordinal_jobmarket_approval) Then
                    .JobMarketApproval = reader.GetInt16(m_ordinal_jobmarket_approval)
                End If
            End With

            Return gradPerson
        End Function

    End Class
End Namespace
