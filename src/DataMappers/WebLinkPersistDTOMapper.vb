' Maps one data reader row to a new WebLinkPersistDTO with a link ID, an extra string, link text
' and the link itself. Positions for the four columns are found by name once, on the first Map
' call, and reused for every row after that. All readers given to one instance therefore need the
' same column order.
Imports System.Data.Common
Imports BELNOVIK.Core.DomainModel
Imports GARROLIX.Directory.DTO

Namespace DataMappers

    Public Class WebLinkPersistDTOMapper
        Implements BELNOVIK.Core.Data.Mappers.IDataMapper

        ''' <summary>
        ''' Set only after all four lookups succeed, so a failed lookup is retried on the next Map
        ''' call.
        ''' </summary>
        Private m_isInitialized As Boolean

        Private m_ordinal_linkID As Integer
        Private m_ordinal_extra As Integer
        Private m_ordinal_linkText As Integer
        Private m_ordinal_link As Integer

        Public Sub New()
            MyBase.New()
            m_isInitialized = False
        End Sub
        Private Sub InitializeMapper(ByVal reader As System.Data.IDataReader)
            PopulateOrdinals(reader)
            m_isInitialized = True
        End Sub
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_linkID = reader.GetOrdinal("linkID")
            m_ordinal_extra = reader.GetOrdinal("extra")
            m_ordinal_linkText = reader.GetOrdinal("linkText")
            m_ordinal_link = reader.GetOrdinal("link")
        End Sub
        Public Overloads Function Map(ByVal reader As System.Data.IDataReader) As Object Implements BELNOVIK.Core.Data.Mappers.IDataMapper.Map
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim link As New WebLinkPersistDTO
            With link
                ' NULL columns are skipped and keep the DTO's starting values. linkID is read as a
                ' 32-bit integer and the rest as strings.
                If Not reader.IsDBNull(m_ordinal_linkID) Then
                    .linkID = reader.GetInt32(m_ordinal_linkID)
                End If
                If Not reader.IsDBNull(m_ordinal_extra) Then
                    .extra = reader.GetString(m_ordinal_extra)
                End If

                If Not reader.IsDBNull(m_ordinal_linkText) Then
                    .linkText = reader.GetString(m_ordinal_linkText)
                End If
                If Not reader.IsDBNull(m_ordinal_link) Then
                    .link = reader.GetString(m_ordinal_link)
                End If

            End With

            Return link
        End Function

    End Class


End Namespace
