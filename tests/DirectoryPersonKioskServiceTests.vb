Imports GARROLIX.Directory.Services

Public Class DirectoryPersonKioskServiceTests
    Inherits DatabaseTest

    ''' <summary>
    ''' xUnit builds a new test class instance for each test, so each test gets its own service and
    ''' its own database.
    ''' </summary>
    Private ReadOnly m_service As New DirectoryPersonKioskService()

    Public Sub New()
        AddPerson(1, "jdoe", "Doe", "Jane")
        AddPerson(2, "zabbot", "Abbot", "Zed")
        ' User 3 is hidden from the kiosk and user 4 is disabled. Both belong to Staff and both
        ' have photos, so every kiosk list must filter them out on those flags alone.
        AddPerson(3, "off", "Able", "Off", kiosk:=False)
        AddPerson(4, "gone", "Able", "Gone", enabled:=False)
        ' User 1 has two office addresses, with sortIndex 10 and 20. User 2 has no address, no
        ' phone and no profile row.
        Exec("INSERT INTO [Directory.addresses] (userID, addressTypeID, addressLine1, addressLine2, city, state, postalCode, sortIndex) VALUES (1, 1, '210 Taylor Hall', 'Box 5', 'Springfield', 'IL', '62701', 10), (1, 1, '5 Main St', NULL, 'Urbana', 'IL', '61801', 20)")
        Exec("INSERT INTO [Directory.phoneNumbers] (userID, phoneNumberTypeID, number, sortIndex) VALUES (1, 1, '555-0100', 10)")
        Exec("INSERT INTO [Directory.profiles] (userID, photoID) VALUES (1, 11), (3, 13), (4, 14)")
        ' Hidden has onKiosk 0 and the lowest sortIndex, 5. Faculty (10) sorts before Staff (20).
        Exec("INSERT INTO [Directory.groups] (groupID, descr, abbrev, sortIndex, onKiosk) VALUES (1, 'Staff', 'ST', 20, 1), (2, 'Faculty', 'FA', 10, 1), (3, 'Hidden', 'HI', 5, 0)")
        Exec("INSERT INTO [Directory.groupMembers] (userID, groupID) VALUES (1, 1), (2, 1), (3, 1), (4, 1), (1, 2), (2, 3)")
    End Sub

    <Fact> Public Sub GetTaylorPeopleListsKioskPeopleWithTheirOffice()
        Dim people = m_service.GetTaylorPeople()
        ' User 2 comes before user 1 in last-name order, and users 3 and 4 are absent.
        Assert.Equal({2, 1}, people.Select(Function(p) p.UserID))
        Assert.Equal("210", people(1).Office)
        Assert.Equal("", people(0).Office)
    End Sub

    <Fact> Public Sub GetTaylorPeopleByGroupsGathersKioskGroupsInOrderWithTheirPeople()
        Dim groups = m_service.GetTaylorPeopleByGroups()
        Assert.Equal({"Faculty", "Staff"}, groups.Select(Function(g) g.Description))
        Assert.Equal({"FA", "ST"}, groups.Select(Function(g) g.Abbreviation))
        ' Faculty holds only user 1. In Staff, users 3 and 4 are dropped and users 2 and 1 stay in
        ' last-name order.
        Assert.Equal({1}, groups(0).People.Select(Function(p) p.UserID))
        Assert.Equal({2, 1}, groups(1).People.Select(Function(p) p.UserID))
        Assert.Equal("210", groups(1).People(1).Office)
        ' The order of people must survive serialization to a client.
        Assert.Equal({2, 1}, RoundTrip(groups)(1).People.Select(Function(p) p.UserID))
    End Sub

    <Fact> Public Sub GetTaylorPhotoByGroupsListsOnlyPeopleWithAPhoto()
        ' Users 3 and 4 have photos but are filtered out. User 2 is kiosk-visible but has no
        ' photo, so each group keeps only user 1.
        Dim groups = m_service.GetTaylorPhotoByGroups()
        Assert.Equal({"Faculty", "Staff"}, groups.Select(Function(g) g.Description))
        For Each group In groups
            Dim person = group.People.Single()
            Assert.Equal(1, person.UserID)
            Assert.Equal(11, person.PhotoID)
            Assert.Equal("Jane Doe", person.DisplayName)
        Next
        Assert.Equal(11, RoundTrip(groups)(0).People.Single().PhotoID)
    End Sub

    <Fact> Public Sub GroupsSharingASortIndexAreEachListedOnceWithAllTheirPeople()
        AddPerson(5, "bbaker", "Baker", "Bea")
        AddPerson(6, "qquill", "Quill", "Quin")
        Exec("INSERT INTO [Directory.profiles] (userID, photoID) VALUES (5, 15), (6, 16)")
        ' Deans shares sortIndex 20 with Staff. It is expected after Staff (groupID 1), which
        ' matches id order.
        Exec("INSERT INTO [Directory.groups] (groupID, descr, abbrev, sortIndex, onKiosk) VALUES (4, 'Deans', 'DE', 20, 1)")
        Exec("INSERT INTO [Directory.groupMembers] (userID, groupID) VALUES (5, 4), (6, 4)")
        Dim groups = m_service.GetTaylorPeopleByGroups()
        Assert.Equal({"Faculty", "Staff", "Deans"}, groups.Select(Function(g) g.Description))
        Assert.Equal({2, 1}, groups(1).People.Select(Function(p) p.UserID))
        ' Users 5 and 6 are expected in last-name order, Baker then Quill. Each shared-index group
        ' appears once, holding only its own members.
        Assert.Equal({5, 6}, groups(2).People.Select(Function(p) p.UserID))
        Dim photos = m_service.GetTaylorPhotoByGroups()
        Assert.Equal({"Faculty", "Staff", "Deans"}, photos.Select(Function(g) g.Description))
        Assert.Equal({5, 6}, photos(2).People.Select(Function(p) p.UserID))
    End Sub

    ''' <summary>
    ''' What a client of the service receives: the value written and read back by DataContractSerializer.
    ''' </summary>
    Private Shared Function RoundTrip(Of T)(value As T) As T
        Dim serializer As New Runtime.Serialization.DataContractSerializer(GetType(T))
        Using stream As New IO.MemoryStream()
            serializer.WriteObject(stream, value)
            ' WriteObject leaves the stream at its end, so it is rewound before reading. Otherwise
            ' ReadObject would start with nothing to read.
            stream.Position = 0
            Return CType(serializer.ReadObject(stream), T)
        End Using
    End Function

    <Fact> Public Sub GetPersonReadsOneKioskPersonWithOfficePhoneAndAddress()
        Dim person = m_service.GetPerson(1)
        Assert.Equal(11, person.PhotoID)
        Assert.Equal("555-0100", person.OfficePhone)
        Assert.Equal("210 Taylor Hall" & vbNewLine & "Box 5" & vbNewLine & "Springfield, IL 62701", person.OfficeAddress.ToAddressBlock)
        ' User 3 is hidden from the kiosk and user 4 is disabled, so both lookups give Nothing.
        Assert.Null(m_service.GetPerson(3))
        Assert.Null(m_service.GetPerson(4))
    End Sub
End Class
