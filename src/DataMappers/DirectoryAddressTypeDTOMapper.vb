' Turns one row of a data reader into a new DirectoryAddressTypeDTO, copying the address type ID,
' description, active flag and sort index. Column positions are looked up by name on the first Map
' call and cached in fields, so later rows skip the name lookup. Because of that cache, one mapper
' instance expects every reader it is given to share the first reader's column layout.
Imports System.Data.Common
Imports BELNOVIK.Core.DomainModel
Imports GARROLIX.Directory.DTO


Namespace DataMappers

    Public Class DirectoryAddressTypeDTOMapper
        Implements BELNOVIK.Core.Data.Mappers.IDataMapper

        ''' <summary>
        ''' Stays False until all the ordinals have been looked up. If a GetOrdinal call fails
        ''' partway, it is never set, so the next Map call retries the lookup.
        ''' </summary>
        Private m_isInitialized As Boolean

        ''' <summary>
        ''' Zero-based column positions cached from the first reader; e.g. with columns
        ''' addressTypeID, descr, isActive, sortIndex in that order these are 0, 1, 2 and 3.
        ''' </summary>
        Private m_ordinal_addressTypeID As Integer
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
            m_ordinal_addressTypeID = reader.GetOrdinal("addressTypeID")
            m_ordinal_descr = reader.GetOrdinal("descr")
            m_ordinal_isActive = reader.GetOrdinal("isActive")
            m_ordinal_sortIndex = reader.GetOrdinal("sortIndex")
        End Sub
        ''' <summary>
        ''' Each call returns a fresh DTO as Object for the caller to cast; a NULL column leaves its
        ''' property as the new object has it.
        ''' </summary>
        Public Overloads Function Map(ByVal reader As System.Data.IDataReader) As Object Implements BELNOVIK.Core.Data.Mappers.IDataMapper.Map
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim addressType As New DirectoryAddressTypeDTO
            With addressType
                If Not reader.IsDBNull(m_ordinal_addressTypeID) Then
                    .AddressTypeID = reader.GetInt16(m_ordinal_addressTypeID)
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

            Return addressType
        End Function

    End Class

End Namespace
