' Maps one data reader row to a new WebGroupMemberPersistDTO carrying a group ID and an attribute
' string. The groupID and attribute positions are resolved once, on the first Map call, and reused
' for later rows.
Imports System.Data.Common
Imports BELNOVIK.Core.DomainModel
Imports GARROLIX.Directory.DTO

Namespace DataMappers
    Friend Class WebGroupMemberPersistDTOMapper
        Implements BELNOVIK.Core.Data.Mappers.IDataMapper

        Private m_isInitialized As Boolean

        Private m_ordinal_groupID As Integer
        Private m_ordinal_attribute As Integer

        Public Sub New()
            MyBase.New()
            m_isInitialized = False
        End Sub
        Private Sub InitializeMapper(ByVal reader As System.Data.IDataReader)
            PopulateOrdinals(reader)
            m_isInitialized = True
        End Sub
        ''' <summary>
        ''' Both names must exist in the result set, since GetOrdinal fails on an absent name and
        ''' Map would then retry the lookup on its next call.
        ''' </summary>
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_groupID = reader.GetOrdinal("groupID")
            m_ordinal_attribute = reader.GetOrdinal("attribute")
        End Sub
        Public Overloads Function Map(ByVal reader As System.Data.IDataReader) As Object Implements BELNOVIK.Core.Data.Mappers.IDataMapper.Map
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim webGroupMember As New WebGroupMemberPersistDTO
            With webGroupMember
                If Not reader.IsDBNull(m_ordinal_groupID) Then
                    ' A NULL groupID or attribute leaves that field as the new DTO holds it.
                    .groupID = reader.GetInt32(m_ordinal_groupID)
                End If
                If Not reader.IsDBNull(m_ordinal_attribute) Then
                    .attribute = reader.GetString(m_ordinal_attribute)
                End If

            End With

            Return webGroupMember
        End Function

    End Class
End Namespace
