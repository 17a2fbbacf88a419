Imports GARROLIX.Directory.DTO
Imports GARROLIX.Directory.Services

''' <summary>
''' Media are seeded in the constructor. Fax is inactive and has the lowest sortIndex, 5; Print has
''' 10 and Radio has 20. Only Radio has notes.
''' </summary>
Public Class DirectoryMediaServiceTests
    Inherits DatabaseTest

    Public Sub New()
        Exec("INSERT INTO [Directory.media] (mediaID, descr, sortIndex, isActive, notes) VALUES (1, 'Radio', 20, 1, 'AM'), (2, 'Print', 10, 1, NULL), (3, 'Fax', 5, 0, NULL)")
    End Sub

    <Fact> Public Sub GetActiveMediaListsActiveMediaInOrder()
        Dim media = New DirectoryMediaService().GetActiveMedia()
        ' Print (10) comes before Radio (20), so active media are ordered by sortIndex ascending.
        ' Fax is left out even though its index is lowest.
        Assert.Equal({"Print", "Radio"}, media.Select(Function(m) m.Description))
        Assert.Equal({2S, 1S}, media.Select(Function(m) m.MediaID))
        ' media(1) is Radio, the only medium with a note.
        Assert.Equal("AM", media(1).Notes)
    End Sub

    <Fact> Public Sub MediaUserSaveMakesThePersonsMediaTheListAndKeepsOtherPeoples()
        AddPerson(1, "jdoe", "Doe", "Jane")
        ' User 1 starts linked to medium 3, the inactive Fax. User 2's link to medium 1 is the
        ' control row.
        Exec("INSERT INTO [Directory.media_users] (userID, mediaID) VALUES (1, 3), (2, 1)")
        Dim service As New DirectoryMediaUserService()
        Dim person As DirectoryPersonPersistDTO = New DirectoryPersonService().GetPersonDTO(1)
        ' GetPersonDTO returns links whatever the medium's active flag, so the inactive medium 3
        ' appears.
        Assert.Equal({3S}, person.Media)
        person.Media = New List(Of Short) From {1, 2}
        ' Save accepts the person DTO here and a DirectoryMediaUserDTO built from it below. Both
        ' replace the person's whole set: {3}, then {1, 2}, then {2}.
        service.Save(person)
        ' The test sorts the ids because it does not rely on the order GetMediaForPerson returns.
        Assert.Equal({1S, 2S}, service.GetMediaForPerson(1).OrderBy(Function(m) m))

        person.Media = New List(Of Short) From {2}
        service.Save(New DirectoryMediaUserDTO(person))
        Assert.Equal({2S}, service.GetMediaForPerson(1))
        ' User 2's link to medium 1 survives both of user 1's saves.
        Assert.Equal({1S}, service.GetMediaForPerson(2))
    End Sub

    <Fact> Public Sub GetEnabledListsEachEnabledPersonOnceWithOnlyActiveMedia()
        AddPerson(1, "jdoe", "Doe", "Jane")
        AddPerson(2, "zabbot", "Abbot", "Zed")
        ' User 3 is disabled and linked to active medium 1, so GetEnabled must still leave them
        ' out.
        AddPerson(3, "off", "Able", "Off", enabled:=False)
        Exec("INSERT INTO [Directory.addresses] (userID, addressTypeID, addressLine1, sortIndex) VALUES (1, 1, '210 Taylor Hall', 10)")
        Exec("INSERT INTO [Directory.phoneNumbers] (userID, phoneNumberTypeID, number, sortIndex) VALUES (1, 1, '555-0100', 10)")
        ' User 1 is linked to media 1, 2 and 3, and medium 3 is inactive. User 2 is linked only to
        ' medium 3.
        Exec("INSERT INTO [Directory.media_users] (userID, mediaID) VALUES (1, 1), (1, 2), (1, 3), (2, 3), (3, 1)")
        Dim people = New DirectoryPersonMediaService().GetEnabled()
        ' User 2 comes before user 1, which matches last-name order rather than id order. User 1
        ' appears once even though three media rows join to them.
        Assert.Equal({2, 1}, people.Select(Function(p) p.UserID))
        ' User 2 is still listed, with an empty Media list, although their only medium is
        ' inactive.
        Assert.Empty(people(0).Media)
        Assert.Equal({"Radio", "Print"}, people(1).Media.Select(Function(m) m.Description).OrderByDescending(Function(d) d))
        ' DisplayName and Email are the values AddPerson builds. The office address and phone come
        ' from the type 1 address and phone rows.
        Assert.Equal({"Jane Doe", "jdoe", "jdoe@example.edu", "210 Taylor Hall", "555-0100"}, {people(1).DisplayName, people(1).sAMAccountName, people(1).Email, people(1).OfficeAddress, people(1).OfficePhone})
    End Sub
End Class

Public Class OperationalAreaServiceTests
    Inherits DatabaseTest

    ''' <summary>
    ''' Areas are seeded in the constructor. Closed is inactive and has the lowest sortIndex, so it
    ''' would lead any list that ignored the active flag.
    ''' </summary>
    Public Sub New()
        Exec("INSERT INTO [DeptAdmin.opAreas] (opAreaID, descr, sortIndex, isActive) VALUES (1, 'Payroll', 20, 1), (2, 'IT', 10, 1), (3, 'Closed', 5, 0)")
    End Sub

    <Fact> Public Sub GetActiveAndGetListingsWebGatherActiveAreasInOrderWithTheirWebPeople()
        AddPerson(1, "jdoe", "Doe", "Jane")
        AddPerson(2, "zabbot", "Abbot", "Zed")
        ' User 3 is hidden from the web but belongs to IT, so GetListingsWeb must drop them.
        AddPerson(3, "hidden", "Able", "Hidden", web:=False)
        ' User 1 also belongs to the inactive area 3, which must not appear anywhere.
        Exec("INSERT INTO [DeptAdmin.opAreaMembers] (userID, opAreaID, responsibilities) VALUES (1, 1, 'Checks'), (1, 2, 'Help desk'), (2, 2, NULL), (3, 2, 'Servers'), (1, 3, 'Old')")
        Dim service As New OperationalAreaService()
        Assert.Equal({"IT", "Payroll"}, service.GetActive().Select(Function(a) a.Description))

        Dim listings = service.GetListingsWeb()
        Assert.Equal({"IT", "Payroll"}, listings.Select(Function(a) a.Description))
        ' In IT, user 2 comes before user 1 in last-name order.
        Assert.Equal({2, 1}, listings(0).People.Select(Function(p) p.UserID))
        ' User 2's NULL responsibilities come back as an empty string, not Nothing.
        Assert.Equal({"", "Help desk"}, listings(0).People.Select(Function(p) p.Attribute))
        Assert.Equal("Checks", listings(1).People.Single().Attribute)

        ' With every sortIndex equal, Payroll (id 1) is expected before IT (id 2). That matches id
        ' order, not alphabetical order.
        Exec("UPDATE [DeptAdmin.opAreas] SET sortIndex = 10")
        Exec("INSERT INTO [DeptAdmin.opAreaMembers] (userID, opAreaID) VALUES (2, 1)")
        listings = service.GetListingsWeb()
        Assert.Equal({"Payroll", "IT"}, listings.Select(Function(a) a.Description))
        Assert.Equal({2, 1}, listings(0).People.Select(Function(p) p.UserID))
    End Sub

    <Fact> Public Sub MemberSaveMakesThePersonsAreasTheListAndKeepsOtherPeoples()
        ' No AD.users rows exist here. The member service is exercised on membership rows alone,
        ' and user 2's row is the control.
        Exec("INSERT INTO [DeptAdmin.opAreaMembers] (userID, opAreaID, responsibilities) VALUES (1, 1, 'Checks'), (2, 1, 'Audit')")
        Dim service As New OperationalAreaMemberService()
        Dim areas As IList(Of OperationalAreaMemberPersistDTO) = service.GetByPersonDTO(1)
        Assert.Equal("Checks", areas.Single().responsibilities)
        areas(0).responsibilities = "Checks and stubs"
        areas.Add(New OperationalAreaMemberPersistDTO With {.opAreaID = 2, .responsibilities = "Help desk"})
        service.Save(New OperationalAreaMemberPersistCollection(1, areas))
        ' Responsibilities are ordered by opAreaID in the test, so the assertion does not rely on
        ' the order the service returns.
        Assert.Equal({"Checks and stubs", "Help desk"}, service.GetByPersonDTO(1).OrderBy(Function(a) a.opAreaID).Select(Function(a) a.responsibilities))

        ' areas(1) is the DTO for area 2 from before the first save. The test expects the list to
        ' become area 2 alone, so area 1's row for user 1 is removed.
        service.Save(New OperationalAreaMemberPersistCollection(1, {areas(1)}))
        Assert.Equal(2S, service.GetByPersonDTO(1).Single().opAreaID)
        Assert.Equal("Audit", service.GetByPersonDTO(2).Single().responsibilities)
    End Sub
End Class

Public Class IdentityPersonServiceTests
    Inherits DatabaseTest

    <Fact> Public Sub GetPersonReadsAnEnabledPersonByIdAndByAccount()
        AddPerson(1, "jdoe", "Doe", "Jane")
        AddPerson(2, "off", "Able", "Off", enabled:=False)
        ' AddPerson sets no middle name, so it is written directly.
        Exec("UPDATE [AD.users] SET middleName = 'Q' WHERE userID = 1")
        Dim service As New GARROLIX.Identity.Services.IdentityPersonService()
        ' Both overloads, by id and by account name, must return the same fields.
        For Each person As GARROLIX.Identity.IdentityPerson In {service.GetPerson(1), service.GetPerson("jdoe")}
            Assert.Equal({"1", "Doe", "Jane", "Q", "Jane Doe", "jdoe"}, {person.UserID.ToString(), person.LastName, person.FirstName, person.MiddleName, person.DisplayName, person.Username})
        Next
        ' The disabled user 2 gives Nothing from both lookups.
        Assert.Null(service.GetPerson(2))
        Assert.Null(service.GetPerson("off"))
    End Sub
End Class
