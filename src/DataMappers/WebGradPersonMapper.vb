' Builds a WebGradPerson from one data reader row, combining name and account columns, photo and
' e-mail visibility flags, profile text, a web group, and job market and degree details.
' PopulateOrdinals looks up every column position by name, and Map triggers that lookup through
' InitializeMapper only on its first call. After that, Map reads each column by its cached
' position. Every property is set only when its column is not NULL, so the returned object keeps
' its starting values for the rest. Because the positions are kept, one instance must only see
' readers whose columns sit in the same order as the first one.
Imports System.Data.Common
Imports BELNOVIK.Core.DomainModel
Imports GARROLIX.Directory.DTO


Namespace DataMappers
    Public Class WebGradPersonMapper
        Implements BELNOVIK.Core.Data.Mappers.IDataMapper

        ''' <summary>
        ''' Guards the one-time lookup. It is set only after PopulateOrdinals returns, so a failed
        ''' lookup (a missing column) leaves it False and the lookup runs again on the next call.
        ''' </summary>
        Private m_isInitialized As Boolean

        ''' <summary>
        ''' Cached zero-based positions of the named columns, valid only for readers that share the
        ''' first reader's layout; e.g. if userID is column 0 in the first reader, every later read
        ''' of UserID takes column 0.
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
        Private m_ordinal_web_group As Integer

        Private m_ordinal_list_jobmarket As Integer
        Private m_ordinal_degreeID As Integer
        Private m_ordinal_advisors As Integer
        Private m_ordinal_jobmarket_paper_title As Integer
        Private m_ordinal_jobmarket_paper_link As Integer
        Private m_ordinal_jobmarket_approval As Integer
        Private m_ordinal_degree_descr As Integer
        Private m_ordinal_degree_sortIndex As Integer

        Public Sub New()
            MyBase.New()
            m_isInitialized = False
        End Sub
        Private Sub InitializeMapper(ByVal reader As System.Data.IDataReader)
            PopulateOrdinals(reader)
            m_isInitialized = True
        End Sub
        ''' <summary>
        ''' Public, so it can be called to re-resolve the positions for a reader with a different
        ''' layout. It does not touch m_isInitialized, so calling it before the first Map still
        ''' leads Map to look the positions up again from that reader.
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
            m_ordinal_web_group = reader.GetOrdinal("web_group")

            m_ordinal_list_jobmarket = reader.GetOrdinal("list_jobmarket")
            m_ordinal_degreeID = reader.GetOrdinal("degreeID")
            m_ordinal_advisors = reader.GetOrdinal("advisors")
            m_ordinal_jobmarket_paper_title = reader.GetOrdinal("jobmarket_paper_title")
            m_ordinal_jobmarket_paper_link = reader.GetOrdinal("jobmarket_paper_link")
            m_ordinal_jobmarket_approval = reader.GetOrdinal("jobmarket_approval")
            m_ordinal_degree_descr = reader.GetOrdinal("degree_descr")
            m_ordinal_degree_sortIndex = reader.GetOrdinal("degree_sortIndex")

        End Sub
        ''' <summary>
        ''' The reader must already be positioned on a row, after Read returns True. Map only reads
        ''' the current row and never advances the reader.
        ''' </summary>
        Public Overloads Function Map(ByVal reader As System.Data.IDataReader) As Object Implements BELNOVIK.Core.Data.Mappers.IDataMapper.Map
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim gradPerson As New WebGradPerson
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
                    ' The sAMAccountName column is stored under a property of the same name,
                    ' unlike WebGradPersonPersistDTOMapper, where it becomes Username.
                    .sAMAccountName = reader.GetString(m_ordinal_sAMAccountName)
                End If

                If Not reader.IsDBNull(m_ordinal_interests) Then
                    ' The interests column lands in the Fields property, not a property named
                    ' after the column.
                    .Fields = reader.GetString(m_ordinal_interests)
                End If
                If Not reader.IsDBNull(m_ordinal_personalWeb) Then
                    .personalWeb = reader.GetString(m_ordinal_personalWeb)
                End If
                If Not reader.IsDBNull(m_ordinal_education) Then
                    .Education = reader.GetString(m_ordinal_education)
                End If
                If Not reader.IsDBNull(m_ordinal_web_group) Then
                    ' web_group is read as text here, not as a group ID.
                    .WebGroup = reader.GetString(m_ordinal_web_group)
                End If

                If Not reader.IsDBNull(m_ordinal_mail) Then
                    .Email = reader.GetString(m_ordinal_mail)
                End If

                If Not reader.IsDBNull(m_ordinal_photoID) Then
                    .photoID = reader.GetInt32(m_ordinal_photoID)
                End If

                If Not reader.IsDBNull(m_ordinal_personalWeb) Then
                    .personalWeb = reader.GetString(m_ordinal_personalWeb)
                End If

                If Not reader.IsDBNull(m_ordinal_showPhoto) Then
                    ' showPhoto and showEmail are read with GetBoolean, so these columns must come
                    ' back as booleans.
                    .showPhoto = reader.GetBoolean(m_ordinal_showPhoto)
                End If
                If Not reader.IsDBNull(m_ordinal_showEmail) Then
                    .showEmail = reader.GetBoolean(m_ordinal_showEmail)
                End If

                If Not reader.IsDBNull(m_ordinal_list_jobmarket) Then
                    .ListOnJobMarketSite = reader.GetBoolean(m_ordinal_list_jobmarket)
                End If

                If Not reader.IsDBNull(m_ordinal_degreeID) Then
                    ' degreeID, jobmarket_approval and degree_sortIndex are all read with
                    ' GetInt16, so these must be 16-bit integer columns.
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

                If Not reader.IsDBNull(m_ordinal_degree_descr) Then
                    ' degree_descr and degree_sortIndex carry the degree's description and
                    ' ordering alongside the person's DegreeID.
                    .DegreeDescription = reader.GetString(m_ordinal_degree_descr)
                End If
                If Not reader.IsDBNull(m_ordinal_degree_sortIndex) Then
                    .DegreeSortIndex = reader.GetInt16(m_ordinal_degree_sortIndex)
                End If
            End With

            Return gradPerson
        End Function

    End Class
End Namespace
