' Builds a WebInformationGradDetail from one data reader row, adding job market fields and a
' degree to the user ID, CV flag, personal website and education. On the first Map call,
' InitializeMapper runs PopulateOrdinals to find each column by name. The cached positions are
' then used for this row and all later ones. Every column is copied only when it is not NULL.
Imports System.Data.Common
Imports BELNOVIK.Core.DomainModel
Imports GARROLIX.Directory.DTO


Namespace DataMappers

    Public Class WebInformationGradDetailMapper
        Implements BELNOVIK.Core.Data.Mappers.IDataMapper

        ''' <summary>
        ''' False until all nine positions are found; a missing column leaves it False, so the
        ''' lookup repeats on the next call.
        ''' </summary>
        Private m_isInitialized As Boolean

        Private m_ordinal_userID As Integer
        Private m_ordinal_hasCV As Integer
        Private m_ordinal_personalWeb As Integer
        Private m_ordinal_education As Integer

        ''' <summary>
        ''' Positions of the job market and degree columns, zero-based and fixed by the first
        ''' reader; e.g. if list_jobmarket is column 4 there, every later row reads
        ''' ListOnJobMarketSite from column 4, whatever that reader holds at that position.
        ''' </summary>
        Private m_ordinal_list_jobmarket As Integer
        Private m_ordinal_degree As Integer
        Private m_ordinal_advisors As Integer
        Private m_ordinal_jobmarket_paper_title As Integer
        Private m_ordinal_jobmarket_paper_link As Integer

        Public Sub New()
            MyBase.New()
            m_isInitialized = False
        End Sub
        Private Sub InitializeMapper(ByVal reader As System.Data.IDataReader)
            PopulateOrdinals(reader)
            m_isInitialized = True
        End Sub
        ''' <summary>
        ''' Callable directly, but it does not set m_isInitialized, so Map still performs its own
        ''' lookup on the first call.
        ''' </summary>
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_userID = reader.GetOrdinal("userID")
            m_ordinal_hasCV = reader.GetOrdinal("hasCV")
            m_ordinal_personalWeb = reader.GetOrdinal("personalWeb")
            m_ordinal_education = reader.GetOrdinal("education")

            m_ordinal_list_jobmarket = reader.GetOrdinal("list_jobmarket")
            m_ordinal_degree = reader.GetOrdinal("degree")
            m_ordinal_advisors = reader.GetOrdinal("advisors")
            m_ordinal_jobmarket_paper_title = reader.GetOrdinal("jobmarket_paper_title")
            m_ordinal_jobmarket_paper_link = reader.GetOrdinal("jobmarket_paper_link")

        End Sub
        ''' <summary>
        ''' Returns a new object per call, typed as Object. The caller casts it and advances the
        ''' reader between calls.
        ''' </summary>
        Public Overloads Function Map(ByVal reader As System.Data.IDataReader) As Object Implements BELNOVIK.Core.Data.Mappers.IDataMapper.Map
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim detail As New WebInformationGradDetail
            With detail
                If Not reader.IsDBNull(m_ordinal_userID) Then
                    .UserID = reader.GetInt32(m_ordinal_userID)
                End If
                If Not reader.IsDBNull(m_ordinal_hasCV) Then
                    .HasCV = reader.GetBoolean(m_ordinal_hasCV)
                End If
                If Not reader.IsDBNull(m_ordinal_personalWeb) Then
                    .PersonalWebsite = reader.GetString(m_ordinal_personalWeb)
                End If
                If Not reader.IsDBNull(m_ordinal_education) Then
                    .Education = reader.GetString(m_ordinal_education)
                End If
                If Not reader.IsDBNull(m_ordinal_list_jobmarket) Then
                    ' list_jobmarket must come back as a boolean for GetBoolean.
                    .ListOnJobMarketSite = reader.GetBoolean(m_ordinal_list_jobmarket)
                End If
                If Not reader.IsDBNull(m_ordinal_degree) Then
                    ' degree is read as text into Degree, not as an ID.
                    .Degree = reader.GetString(m_ordinal_degree)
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
            End With

            Return detail
        End Function

    End Class
End Namespace
