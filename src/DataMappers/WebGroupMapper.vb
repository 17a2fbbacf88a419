' Turns one data reader row into a new WebGroup with its group ID, description, active flag and
' sort index. The four column positions are looked up by name on the first Map call only, and the
' instance keeps using those positions for every later reader.
Imports System.Data.Common
Imports BELNOVIK.Core.DomainModel
Imports GARROLIX.Directory.DTO

Namespace DataMappers
    Friend Class WebGroupMapper
        Implements BELNOVIK.Core.Data.Mappers.IDataMapper

        ''' <summary>
        ''' Stays False if a column lookup fails, so the next Map call retries it.
        ''' </summary>
        Private m_isInitialized As Boolean

        Private m_ordinal_groupID As Integer
        Private m_ordinal_descr As Integer
        Private m_ordinal_isActive As Integer
        Private m_ordinal_sortIndex As Integer

        Public Sub New()
            MyBase.New()
            m_isInitialized = False
        End Sub
        Private Sub InitializeMapper(ByVal reader As System.Data.IDataReader)
            PopulateOrdinals(reader)
            m_isInitialized = True
        End Sub
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_groupID = reader.GetOrdinal("groupID")
            m_ordinal_descr = reader.GetOrdinal("descr")
            m_ordinal_isActive = reader.GetOrdinal("isActive")
            m_ordinal_sortIndex = reader.GetOrdinal("sortIndex")
        End Sub
        ''' <summary>
        ''' Each NULL column is skipped, leaving that WebGroup property at its starting value.
        ''' groupID is read as a 32-bit integer, while sortIndex is read as a 16-bit one.
        ''' </summary>
        Public Overloads Function Map(ByVal reader As System.Data.IDataReader) As Object Implements BELNOVIK.Core.Data.Mappers.IDataMapper.Map
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim webGroup As New WebGroup
            With webGroup
                If Not reader.IsDBNull(m_ordinal_groupID) Then
                    .GroupID = reader.GetInt32(m_ordinal_groupID)
                End If
                If Not reader.IsDBNull(m_ordinal_descr) Then
                    .Description = reader.GetString(m_ordinal_descr)
                End If
                If Not reader.IsDBNull(m_ordinal_isActive) Then
                    .IsActive = reader.GetBoolean(m_ordinal_isActive)
                End If
                If Not reader.IsDBNull(m_ordinal_sortIndex) Then
                    .SortIndex = reader.GetInt16(m_ordinal_sortIndex)
                End If

            End With

            Return webGroup
        End Function

    End Class
End Namespace
