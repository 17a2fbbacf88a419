' Maps one data reader row to a new WebAffiliationPersistDTO holding the affiliation ID, title and
' organization. The three column positions are resolved by name on the first Map call and reused
' afterwards, so an instance is meant for readers with one fixed column order.
Imports System.Data.Common
Imports BELNOVIK.Core.DomainModel
Imports GARROLIX.Directory.DTO

Namespace DataMappers

    Friend Class WebAffiliationPersistDTOMapper
        Implements BELNOVIK.Core.Data.Mappers.IDataMapper

        Private m_isInitialized As Boolean

        Private m_ordinal_affID As Integer
        Private m_ordinal_title As Integer
        Private m_ordinal_organization As Integer

        Public Sub New()
            MyBase.New()
            m_isInitialized = False
        End Sub
        Private Sub InitializeMapper(ByVal reader As System.Data.IDataReader)
            PopulateOrdinals(reader)
            m_isInitialized = True
        End Sub
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            ' GetOrdinal fails when a column name is absent, so each named column must be in the
            ' result set even if all its values are NULL.
            m_ordinal_affID = reader.GetOrdinal("affID")
            m_ordinal_title = reader.GetOrdinal("title")
            m_ordinal_organization = reader.GetOrdinal("organization")
        End Sub
        Public Overloads Function Map(ByVal reader As System.Data.IDataReader) As Object Implements BELNOVIK.Core.Data.Mappers.IDataMapper.Map
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim affiliation As New WebAffiliationPersistDTO
            With affiliation
                ' NULL columns are skipped, leaving that property as the new DTO starts; affID is
                ' read as a 32-bit integer.
                If Not reader.IsDBNull(m_ordinal_affID) Then
                    .affID = reader.GetInt32(m_ordinal_affID)
                End If
                If Not reader.IsDBNull(m_ordinal_title) Then
                    .title = reader.GetString(m_ordinal_title)
                End If
                If Not reader.IsDBNull(m_ordinal_organization) Then
                    .organization = reader.GetString(m_ordinal_organization)
                End If

            End With

            Return affiliation
        End Function

    End Class
End Namespace
