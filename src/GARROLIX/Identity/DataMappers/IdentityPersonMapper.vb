' Turns data reader rows into identity person objects. The factory hands out a fresh person mapper
' when the requested type's simple name matches the identity person type, and a generic mapper
' otherwise. The person mapper looks up its six column ordinals on the first row it maps and
' reuses them for every later row, so one instance must only see readers with the same column
' layout. A null column leaves the matching property unassigned.
Imports GARROLIX.Directory
Namespace Global.GARROLIX.Identity.DataMappers
    Public Class IdentityMapperFactory
        Implements BELNOVIK.Core.Data.Mappers.IDataMapperFactory

        Public Function GetMapper(ByVal objectType As System.Type) As BELNOVIK.Core.Data.Mappers.IDataMapper _
    Implements BELNOVIK.Core.Data.Mappers.IDataMapperFactory.GetMapper
            ' Only the simple type name is compared, so the namespace is not checked.
            If objectType.Name = GetType(GARROLIX.Identity.IdentityPerson).Name Then
                Return New IdentityPersonMapper
            End If

            Return New BELNOVIK.Core.Data.Mappers.GenericMapper(objectType)
        End Function
    End Class

    Public Class IdentityPersonMapper
        Implements BELNOVIK.Core.Data.Mappers.IDataMapper

        ''' <summary>
        ''' Stays False until the first Map call caches the ordinals; after that the cached
        ''' positions are not looked up again by Map.
        ''' </summary>
        Private m_isInitialized As Boolean = False
        Private m_ordinal_userID As Integer
        Private m_ordinal_lastName As Integer
        Private m_ordinal_firstName As Integer
        Private m_ordinal_middleName As Integer
        Private m_ordinal_displayName As Integer
        Private m_ordinal_sAMAccountName As Integer

        Private Sub InitializeMapper(ByVal reader As System.Data.IDataReader)
            PopulateOrdinals(reader)
            m_isInitialized = True
        End Sub

        ''' <summary>
        ''' GetOrdinal fails when a named column is absent, so the query must return all six
        ''' columns.
        ''' </summary>
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_userID = reader.GetOrdinal("userID")
            m_ordinal_lastName = reader.GetOrdinal("lastName")
            m_ordinal_firstName = reader.GetOrdinal("firstName")
            m_ordinal_middleName = reader.GetOrdinal("middleName")
            m_ordinal_displayName = reader.GetOrdinal("displayName")
            m_ordinal_sAMAccountName = reader.GetOrdinal("sAMAccountName")
        End Sub

        Public Function Map(ByVal reader As System.Data.IDataReader) As Object Implements BELNOVIK.Core.Data.Mappers.IDataMapper.Map
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim obj As New GARROLIX.Identity.IdentityPerson
            With obj
                If Not reader.IsDBNull(m_ordinal_userID) Then .UserID = reader.GetInt32(m_ordinal_userID)
                If Not reader.IsDBNull(m_ordinal_lastName) Then .LastName = reader.GetString(m_ordinal_lastName)
                If Not reader.IsDBNull(m_ordinal_firstName) Then .FirstName = reader.GetString(m_ordinal_firstName)
                If Not reader.IsDBNull(m_ordinal_middleName) Then .MiddleName = reader.GetString(m_ordinal_middleName)
                If Not reader.IsDBNull(m_ordinal_displayName) Then .DisplayName = reader.GetString(m_ordinal_displayName)
                ' The sAMAccountName column feeds the Username property.
                If Not reader.IsDBNull(m_ordinal_sAMAccountName) Then .Username = reader.GetString(m_ordinal_sAMAccountName)
            End With

            Return obj
        End Function

    End Class
End Namespace
