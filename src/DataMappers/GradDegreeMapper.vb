Imports System.Data
Imports BELNOVIK.Core.Data.Mappers

Namespace DataMappers
''' <summary>
''' Maps a WIP.degrees row: degreeID, descr, isActive and sortIndex.
''' </summary>
Public Class GradDegreeMapper
    Implements IDataMapper

    ''' <summary>
    ''' Positions are cached from the first reader, so this instance must only be given readers with
    ''' the same column order.
    ''' </summary>
    Private m_isInitialized As Boolean = False

    Private m_ordinal_degreeID As Integer
    Private m_ordinal_descr As Integer
    Private m_ordinal_isActive As Integer
    Private m_ordinal_sortIndex As Integer

    Private Sub InitializeMapper(reader As IDataReader)
        PopulateOrdinals(reader)
        m_isInitialized = True
    End Sub

    ''' <summary>
    ''' GetOrdinal throws if any of the four columns is missing from the result.
    ''' </summary>
    Public Sub PopulateOrdinals(reader As IDataReader)
        m_ordinal_degreeID = reader.GetOrdinal("degreeID")
        m_ordinal_descr = reader.GetOrdinal("descr")
        m_ordinal_isActive = reader.GetOrdinal("isActive")
        m_ordinal_sortIndex = reader.GetOrdinal("sortIndex")
    End Sub

    Public Function Map(reader As IDataReader) As Object Implements IDataMapper.Map
        If Not m_isInitialized Then InitializeMapper(reader)

        ' Only non-NULL columns are copied; degreeID and sortIndex are read as 16-bit integers and
        ' isActive as a Boolean, while a NULL keeps the new GradDegree's starting value.
        Dim m_GradDegree As New GradDegree()
        With m_GradDegree
            If Not reader.IsDBNull(m_ordinal_degreeID) Then .DegreeID = reader.GetInt16(m_ordinal_degreeID)
            If Not reader.IsDBNull(m_ordinal_descr) Then .Description = reader.GetString(m_ordinal_descr)
            If Not reader.IsDBNull(m_ordinal_isActive) Then .IsActive = reader.GetBoolean(m_ordinal_isActive)
            If Not reader.IsDBNull(m_ordinal_sortIndex) Then .SortIndex = reader.GetInt16(m_ordinal_sortIndex)
        End With

        ' Returned as Object; callers cast it to GradDegree.
        Return m_GradDegree
    End Function

End Class
End Namespace
