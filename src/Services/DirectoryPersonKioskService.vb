' Reads people who are enabled and shown on the kiosk from the vwPeopleKiosk view, using one
' DaoDirectory and one mapper factory. Flat lists and single lookups go through dao.GetList and
' GetSingle. The two grouped methods instead read a joined result set themselves. They fold each
' run of rows with the same groupID into one group object, and every row adds one person to that
' group's People list. Both grouped methods therefore depend on their ORDER BY keeping a group's
' rows next to each other.
Imports System.Data
Imports GARROLIX.Directory.Data
Imports BELNOVIK.Core.Data
Imports BELNOVIK.Core.Data.Mappers
Imports GARROLIX.Directory.DataMappers

Namespace Services
Public Class DirectoryPersonKioskService
    ''' <summary>
    ''' The factory is created once per service instance and shared by every query in the class.
    ''' </summary>
    Private m_mapperFactory As IDataMapperFactory = New DirectoryMapperFactory()
    Public ReadOnly Property MapperFactory() As IDataMapperFactory
        Get
            Return m_mapperFactory
        End Get
    End Property
    Private dao As DBDao = New DaoDirectory()

    ''' <summary>
    ''' Returns enabled, kiosk-visible people sorted by last name, then first name.
    ''' </summary>
    Public Function GetTaylorPeople() As IList(Of DirectoryPersonKioskList)
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM [Directory].[vwPeopleKiosk] WHERE isEnabled=1 AND showOnKiosk=1 ORDER BY lastName, firstName;")
        Return dao.GetList(Of DirectoryPersonKioskList)(cmd, MapperFactory)
    End Function
    Public Function GetTaylorPeopleByGroups() As IList(Of DirectoryGroupKioskList)
        ' The join yields one row per group membership in a kiosk group, so a person in two such
        ' groups appears in both. Each row carries both the person columns and the group columns.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT people.[userID],[lastName],[firstName],[middleName],[displayName],[office_addressline1_1], grp.descr, grp.groupID, grp.abbrev, grp.sortIndex FROM [Directory].[vwPeopleKiosk] AS people INNER JOIN Directory.groupMembers AS gmem ON gmem.userID=people.userID INNER JOIN Directory.groups AS grp ON gmem.groupID=grp.groupID WHERE grp.onKiosk=1 AND people.isEnabled=1 AND people.showOnKiosk=1 ORDER BY grp.sortIndex, grp.groupID, people.lastName, people.firstName;")
        ' Both mappers read the same reader row: one builds the group and the other builds the
        ' person.
        Dim groupMapper As IDataMapper = MapperFactory.GetMapper(GetType(DirectoryGroupKioskList))
        Dim personMapper As IDataMapper = MapperFactory.GetMapper(GetType(DirectoryPersonKioskList))

        Dim result As New List(Of DirectoryGroupKioskList)()
        Dim group As DirectoryGroupKioskList = Nothing
        ' Starting at -1 makes the first row open a new group, as long as no groupID equals -1.
        Dim id As Integer = -1

        ' The State flags are tested bitwise, so the connection is opened only when it is not
        ' already open. The Finally block closes it whenever it is open, even if mapping throws
        ' partway through the reader.
        If (cmd.Connection.State And System.Data.ConnectionState.Open) <> System.Data.ConnectionState.Open Then cmd.Connection.Open()
        Try
            Using reader As IDataReader = cmd.ExecuteReader()
                While reader.Read()
                    ' Grouping relies on rows of one group arriving together; ordering by sortIndex
                    ' and then groupID keeps them adjacent even when groups share a sortIndex.
                    If id <> reader("groupID") Then
                        ' The group object is built from the first row of its run. Later rows of
                        ' the same group only add people to it.
                        group = DirectCast(groupMapper.Map(reader), DirectoryGroupKioskList)
                        id = reader("groupID")
                        result.Add(group)
                    End If
                    ' Every row adds a person, including the row that opened the group. For rows
                    ' with groupID 3, 3, 7 the result is two groups, holding two people and one
                    ' person.
                    group.People.Add(DirectCast(personMapper.Map(reader), DirectoryPersonKioskList))
                End While
            End Using
        Finally
            If (cmd.Connection.State And System.Data.ConnectionState.Open) = System.Data.ConnectionState.Open Then cmd.Connection.Close()
        End Try
        Return result
    End Function
    Public Function GetTaylorPhotoByGroups() As IList(Of DirectoryPhotoGroupKioskList)
        ' Works like the grouped people query, but only members with a non-null photoID are kept.
        ' A kiosk group with no such members has no rows, so it does not appear in the result.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT people.[userID],[displayName],[photoID], showPhoto, grp.descr, grp.groupID, grp.abbrev, grp.sortIndex FROM [Directory].[vwPeopleKiosk] AS people INNER JOIN Directory.groupMembers AS gmem ON gmem.userID=people.userID INNER JOIN Directory.groups AS grp ON gmem.groupID=grp.groupID WHERE grp.onKiosk=1 AND people.isEnabled=1 AND people.showOnKiosk=1 AND NOT photoID IS NULL ORDER BY grp.sortIndex, grp.groupID, people.lastName, people.firstName;")
        Dim groupMapper As IDataMapper = MapperFactory.GetMapper(GetType(DirectoryPhotoGroupKioskList))
        Dim personMapper As IDataMapper = MapperFactory.GetMapper(GetType(DirectoryPersonKioskPhoto))

        Dim result As New List(Of DirectoryPhotoGroupKioskList)()
        Dim group As DirectoryPhotoGroupKioskList = Nothing
        Dim id As Integer = -1

        If (cmd.Connection.State And System.Data.ConnectionState.Open) <> System.Data.ConnectionState.Open Then cmd.Connection.Open()
        Try
            Using reader As IDataReader = cmd.ExecuteReader()
                While reader.Read()
                    If id <> reader("groupID") Then
                        group = DirectCast(groupMapper.Map(reader), DirectoryPhotoGroupKioskList)
                        id = reader("groupID")
                        result.Add(group)
                    End If
                    group.People.Add(DirectCast(personMapper.Map(reader), DirectoryPersonKioskPhoto))
                End While
            End Using
        Finally
            If (cmd.Connection.State And System.Data.ConnectionState.Open) = System.Data.ConnectionState.Open Then cmd.Connection.Close()
        End Try
        Return result
    End Function
    Public Function GetPerson(userID As Integer) As DirectoryPersonKiosk
        ' The single lookup applies the same enabled and kiosk-visible filters, so a hidden person
        ' is not returned by ID either.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM Directory.vwPeopleKiosk WHERE isEnabled=1 AND showOnKiosk=1 AND userID=@userID;")
        cmd.Parameters.Add(dao.CreateParameter("@userID", userID))
        Return dao.GetSingle(Of DirectoryPersonKiosk)(cmd, MapperFactory)
    End Function
End Class
End Namespace
