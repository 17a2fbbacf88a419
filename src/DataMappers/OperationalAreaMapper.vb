' Maps a reader row with opAreaID, descr, sortIndex and isActive columns onto a new
' OperationalArea. The class is Friend, so only code in the same assembly, such as the factory,
' can create it. Column positions are resolved once, on the first Map call, and reused for every
' later row.
Imports GARROLIX.Directory.DTO
Imports BELNOVIK.Core.Data.Mappers

Imports System.Data


Namespace DataMappers

    Friend Class OperationalAreaMapper
        Implements IDataMapper

        ''' <summary>
        ''' Set only after all four positions resolve, so a missing column makes the next call try
        ''' again.
        ''' </summary>
        Private m_isInitialized As Boolean = False

        Private m_ordinal_opAreaID As Int32
        Private m_ordinal_descr As Int32
        Private m_ordinal_sortIndex As Int32

        Private m_ordinal_isActive As Int32


        Private Sub InitializeMapper(ByVal reader As IDataReader)

            ' Initialize the ordinals.
            PopulateOrdinals(reader)
            ' Do not perform any additional setup unless necessary and known to be cross-platform/cross-database compatible.
            m_isInitialized = True

        End Sub

        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_opAreaID = reader.GetOrdinal("opAreaID")
            m_ordinal_descr = reader.GetOrdinal("descr")
            m_ordinal_sortIndex = reader.GetOrdinal("sortIndex")

            m_ordinal_isActive = reader.GetOrdinal("isActive")

        End Sub
        Public Function Map(ByVal reader As IDataReader) As Object Implements IDataMapper.Map
            ' Initialize the mapper before first use.
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim obj_operationalArea As New OperationalArea()

            With obj_operationalArea
                ' Both opAreaID and sortIndex are read as 16-bit integers and isActive as a
                ' Boolean. Null columns leave the properties untouched.
                If Not reader.IsDBNull(m_ordinal_opAreaID) Then .OpAreaID = reader.GetInt16(m_ordinal_opAreaID)
                If Not reader.IsDBNull(m_ordinal_descr) Then .Description = reader.GetString(m_ordinal_descr)
                If Not reader.IsDBNull(m_ordinal_sortIndex) Then .SortIndex = reader.GetInt16(m_ordinal_sortIndex)
                If Not reader.IsDBNull(m_ordinal_isActive) Then .IsActive = reader.GetBoolean(m_ordinal_isActive)

            End With

            Return obj_operationalArea

        End Function

    End Class

End Namespace
