' Lists active operational areas with their web-visible members, and lists active areas on their
' own. GetListingsWeb reads a join that has one row per member per area. It folds consecutive rows
' with the same opAreaID into one listing and adds a person from every row. Each person's
' responsibilities in that area are copied into the person's Attribute.
Imports System.Data
Imports GARROLIX.Directory.Data
Imports BELNOVIK.Core.Data
Imports BELNOVIK.Core.Data.Mappers
Imports GARROLIX.Directory.DataMappers

Namespace Services
Public Class OperationalAreaService
    Private dao As DBDao = New DaoDirectory()
    Private ReadOnly MapperFactory As IDataMapperFactory = New DirectoryMapperFactory()

    Public Function GetListingsWeb() As IList(Of OperationalAreaListing)
        ' INNER JOINs drop active areas that have no web-visible members, so those areas are
        ' missing from the result.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT oparea.*, users.*, area_members.responsibilities FROM DeptAdmin.opAreas AS oparea INNER JOIN DeptAdmin.opAreaMembers AS area_members ON oparea.opAreaID = area_members.opAreaID
                    INNER JOIN Directory.vwPeople AS users ON area_members.userID = users.userID
                    WHERE oparea.isActive = 1 AND users.showOnGARROLIXWeb=1
                    ORDER BY oparea.sortIndex, oparea.opAreaID, users.lastName, users.firstName")
        Dim ops As New List(Of OperationalAreaListing)()
        Dim opMapper As IDataMapper = MapperFactory.GetMapper(GetType(OperationalAreaListing))
        Dim personMapper As IDataMapper = MapperFactory.GetMapper(GetType(DirectoryPerson))
        Dim currOp As OperationalAreaListing = Nothing
        Dim readOp As OperationalAreaListing = Nothing
        Dim person As DirectoryPerson = Nothing
        Dim respIndex As Integer = 0
        ' The connection is opened without checking whether it is already open. It is closed in
        ' Finally even when reading throws.
        cmd.Connection.Open()
        Try
            Using reader As IDataReader = cmd.ExecuteReader()
                ' The column ordinal is looked up once, before the loop, and reused for every row.
                respIndex = reader.GetOrdinal("responsibilities")
                While reader.Read()
                    ' An area object is mapped from every row. It is kept only when its opAreaID
                    ' differs from the current area; otherwise it is discarded.
                    readOp = DirectCast(opMapper.Map(reader), OperationalAreaListing)
                    ' Rows of one area must be adjacent; the ORDER BY on sortIndex and then opAreaID
                    ' groups them even when active areas share a sortIndex.
                    If currOp Is Nothing OrElse currOp.OpAreaID <> readOp.OpAreaID Then
                        currOp = readOp
                        ops.Add(currOp)
                    End If
                    person = DirectCast(personMapper.Map(reader), DirectoryPerson)
                    ' Responsibilities are copied only when the column is not null. Otherwise
                    ' Attribute keeps whatever value the mapper gave it.
                    If Not reader.IsDBNull(respIndex) Then person.Attribute = reader.GetString(respIndex)
                    currOp.People.Add(person)
                End While
            End Using
        Finally
            cmd.Connection.Close()
        End Try
        Return ops
    End Function

    Public Function GetActive() As IList(Of OperationalArea)
        ' Returns active areas sorted by sortIndex alone, with no member join.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM DeptAdmin.opAreas WHERE isActive = 1 ORDER BY sortIndex")
        Return dao.GetList(Of OperationalArea)(cmd, MapperFactory)
    End Function
End Class
End Namespace
