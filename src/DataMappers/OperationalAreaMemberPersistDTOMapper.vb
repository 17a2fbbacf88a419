Imports System.Data
Imports BELNOVIK.Core.Data.Mappers

Namespace DataMappers
''' <summary>
''' Maps a DeptAdmin.opAreaMembers row: opAreaID and responsibilities.
''' </summary>
Public Class OperationalAreaMemberPersistDTOMapper
    Implements IDataMapper

    ''' <summary>
    ''' Set after the first call to Map caches both column positions; later readers must put
    ''' opAreaID and responsibilities at the same positions.
    ''' </summary>
    Private m_isInitialized As Boolean = False

    Private m_ordinal_opAreaID As Integer
    Private m_ordinal_responsibilities As Integer

    Private Sub InitializeMapper(reader As IDataReader)
        PopulateOrdinals(reader)
        m_isInitialized = True
    End Sub

    ''' <summary>
    ''' Both columns must be present; GetOrdinal throws otherwise.
    ''' </summary>
    Public Sub PopulateOrdinals(reader As IDataReader)
        m_ordinal_opAreaID = reader.GetOrdinal("opAreaID")
        m_ordinal_responsibilities = reader.GetOrdinal("responsibilities")
    End Sub

    Public Function Map(reader As IDataReader) As Object Implements IDataMapper.Map
        If Not m_isInitialized Then InitializeMapper(reader)

        ' A NULL column leaves its field at the new DTO's starting value; opAreaID is read as a
        ' 16-bit integer.
        Dim m_Member As New OperationalAreaMemberPersistDTO()
        With m_Member
            If Not reader.IsDBNull(m_ordinal_opAreaID) Then .opAreaID = reader.GetInt16(m_ordinal_opAreaID)
            If Not reader.IsDBNull(m_ordinal_responsibilities) Then .responsibilities = reader.GetString(m_ordinal_responsibilities)
        End With

        ' Returned as Object for IDataMapper.Map.
        Return m_Member
    End Function

End Class
End Namespace
