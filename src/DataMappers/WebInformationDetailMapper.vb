' Fills a WebInformationDetail from one data reader row: user ID, a CV flag, personal website,
' education and a scholar profile string. Column positions come from PopulateOrdinals the first
' time Map runs and are then cached. Each instance therefore assumes all its readers list these
' columns in the same order.
Imports System.Data.Common
Imports BELNOVIK.Core.DomainModel
Imports GARROLIX.Directory.DTO


Namespace DataMappers

    Public Class WebInformationDetailMapper
        Implements BELNOVIK.Core.Data.Mappers.IDataMapper

        ''' <summary>
        ''' Set after the lookup finishes; if GetOrdinal throws for a missing column, it stays
        ''' False.
        ''' </summary>
        Private m_isInitialized As Boolean

        Private m_ordinal_userID As Integer
        Private m_ordinal_hasCV As Integer
        Private m_ordinal_personalWeb As Integer
        Private m_ordinal_education As Integer
        Private m_ordinal_google_scholar As Integer


        Public Sub New()
            MyBase.New()
            m_isInitialized = False
        End Sub
        Private Sub InitializeMapper(ByVal reader As System.Data.IDataReader)
            PopulateOrdinals(reader)
            m_isInitialized = True
        End Sub
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_userID = reader.GetOrdinal("userID")
            m_ordinal_hasCV = reader.GetOrdinal("hasCV")
            m_ordinal_personalWeb = reader.GetOrdinal("personalWeb")
            m_ordinal_education = reader.GetOrdinal("education")
            m_ordinal_google_scholar = reader.GetOrdinal("google_scholar")
        End Sub
        ''' <summary>
        ''' Map reads only the current row. With positions 0 to 4 cached from a first reader ordered
        ''' userID, hasCV, personalWeb, education, google_scholar, a NULL in column 2 leaves
        ''' PersonalWebsite unset while the other four are copied.
        ''' </summary>
        Public Overloads Function Map(ByVal reader As System.Data.IDataReader) As Object Implements BELNOVIK.Core.Data.Mappers.IDataMapper.Map
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim detail As New WebInformationDetail
            With detail
                If Not reader.IsDBNull(m_ordinal_userID) Then
                    .UserID = reader.GetInt32(m_ordinal_userID)
                End If
                If Not reader.IsDBNull(m_ordinal_hasCV) Then
                    .HasCV = reader.GetBoolean(m_ordinal_hasCV)
                End If
                If Not reader.IsDBNull(m_ordinal_personalWeb) Then
                    ' The personalWeb column fills PersonalWebsite, and google_scholar fills
                    ' GoogleScholar.
                    .PersonalWebsite = reader.GetString(m_ordinal_personalWeb)
                End If
                If Not reader.IsDBNull(m_ordinal_education) Then
                    .Education = reader.GetString(m_ordinal_education)
                End If
                If Not reader.IsDBNull(m_ordinal_google_scholar) Then
                    .GoogleScholar = reader.GetString(m_ordinal_google_scholar)
                End If
            End With

            Return detail
        End Function

    End Class
End Namespace
