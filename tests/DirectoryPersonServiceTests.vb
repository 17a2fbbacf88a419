Imports GARROLIX.Directory.DTO
Imports GARROLIX.Directory.Services

Public Class DirectoryPersonServiceTests
    Inherits DatabaseTest

    Private ReadOnly m_service As New DirectoryPersonService()

    ''' <summary>
    ''' Jane Doe (1, jdoe) in web group 1 with one complete office address, two office phones, a
    ''' mobile phone, an affiliation and her web profile.
    ''' </summary>
    Private Sub AddJane(Optional enabled As Boolean = True, Optional web As Boolean = True)
        ' enabled and web are passed by position into AddPerson's enabled and web parameters, and
        ' kiosk keeps its default.
        AddPerson(1, "jdoe", "Doe", "Jane", enabled, web)
        Exec("INSERT INTO [Directory.web_groups] (groupID, descr, isActive, sortIndex) VALUES (1, 'Faculty', 1, 10)")
        Exec("INSERT INTO [Directory.profiles] (userID, title, web_groupID, photoID) VALUES (1, 'Professor', 1, 5)")
        Exec("INSERT INTO [WIP.profiles] (userID, narrative, interests, education, officeHours, onLeave) VALUES (1, 'Narrative', 'Trade', 'PhD', 'Mon 2-4', 'Spring')")
        Exec("INSERT INTO [Directory.addresses] (userID, addressTypeID, addressLine1, addressLine2, city, state, postalCode, sortIndex) VALUES (1, 1, '210 Taylor Hall', 'Box 5', 'Springfield', 'IL', '62701', 10)")
        ' The first type 1 number is inserted with sortIndex 20, ahead of the one with 10. Type 2
        ' is the mobile number.
        Exec("INSERT INTO [Directory.phoneNumbers] (userID, phoneNumberTypeID, number, sortIndex) VALUES (1, 1, '555-0101', 20), (1, 1, '555-0100', 10), (1, 2, '555-0199', 10)")
        Exec("INSERT INTO [WIP.affiliations] (userID, title, organization, sortIndex) VALUES (1, 'Fellow', 'NBER', 10)")
    End Sub

    <Fact> Public Sub GetPersonReadsTheEnabledPersonByIdAndByAccount()
        AddJane()
        ' Both overloads must produce identical people.
        For Each person As DirectoryPerson In {m_service.GetPerson(1), m_service.GetPerson("jdoe")}
            Assert.Equal(1, person.UserID)
            Assert.Equal("Jane Doe", person.DisplayName)
            Assert.Equal("jdoe@example.edu", person.Email)
            Assert.Equal(5, person.PhotoID)
            Assert.Equal("Faculty", person.WebGroup)
            Assert.Equal("Professor", person.Title)
            ' OfficePhone lists type 1 numbers by sortIndex, so 0100 (10) comes before 0101 (20)
            ' even though it was inserted second.
            Assert.Equal({"555-0100", "555-0101"}, person.OfficePhone)
            Assert.Equal("555-0199", person.MobilePhone)
            Assert.Equal("210 Taylor Hall" & vbNewLine & "Box 5" & vbNewLine & "Springfield, IL 62701", person.OfficeAddress.Single().ToAddressBlock)
            Assert.Equal("NBER", person.Affiliations.Single().Organization)
            Assert.Equal({"Narrative", "Trade", "PhD", "Mon 2-4", "Spring"}, {person.Narrative, person.Interests, person.Education, person.OfficeHours, person.OnLeave})
        Next
    End Sub

    <Fact> Public Sub OnlyCompleteAddressSlotsAndAffiliationsWithTitleAndOrganizationAreKept()
        AddJane()
        Exec("INSERT INTO [Directory.addresses] (userID, addressTypeID, addressLine1, city, state, postalCode, sortIndex) VALUES (1, 1, '3 Elm St', 'Springfield', 'IL', '62701', 20)")
        ' Only the AEA row has both a title and an organization. The other two must be dropped.
        Exec("INSERT INTO [WIP.affiliations] (userID, title, organization, sortIndex) VALUES (1, 'Editor', NULL, 20), (1, NULL, 'CEPR', 30), (1, 'Member', 'AEA', 40)")
        Dim person As DirectoryPerson = m_service.GetPerson(1)
        Assert.Equal({"210 Taylor Hall", "3 Elm St"}, person.OfficeAddress.Select(Function(a) a.AddressLine1))
        ' Clearing the first address's city makes it incomplete, so a fresh read keeps only the
        ' second address.
        Exec("UPDATE [Directory.addresses] SET city = NULL WHERE addressLine1 = '210 Taylor Hall'")
        Assert.Equal("3 Elm St", m_service.GetPerson(1).OfficeAddress.Single().AddressLine1)
        ' person was read before the UPDATE, so its affiliations are unaffected by it. The rows
        ' lacking a title or organization are gone: NBER (10) then AEA (40).
        Assert.Equal({"NBER", "AEA"}, person.Affiliations.Select(Function(a) a.Organization))
    End Sub

    <Fact> Public Sub DisabledAndHiddenPeopleAreLeftOutWhereTheQuerySaysSo()
        AddJane(enabled:=False)
        Assert.Null(m_service.GetPerson(1))
        Assert.Null(m_service.GetPerson("jdoe"))
        ' The user becomes enabled but hidden from the web. GetPerson should now find them while
        ' GetPersonForWeb should not.
        Exec("UPDATE [AD.users] SET isEnabled = 1, showOnGARROLIXWeb = 0")
        Assert.NotNull(m_service.GetPerson(1))
        Assert.Null(m_service.GetPersonForWeb(1))
        Assert.Null(m_service.GetPersonForWeb("jdoe"))
    End Sub

    <Fact> Public Sub GetPersonForWebReadsAWebVisiblePerson()
        AddJane()
        Assert.Equal("Faculty", m_service.GetPersonForWeb(1).WebGroup)
        Assert.Equal(1, m_service.GetPersonForWeb("jdoe").UserID)
    End Sub

    <Fact> Public Sub GetTaylorHallListsEnabledWebPeopleByLastThenFirstName()
        AddPerson(1, "jdoe", "Doe", "Jane")
        AddPerson(2, "adoe", "Doe", "Adam")
        AddPerson(3, "zabbot", "Abbot", "Zed")
        AddPerson(4, "off", "Able", "Off", enabled:=False)
        AddPerson(5, "hidden", "Able", "Hidden", web:=False)
        ' User 3 (Abbot) comes first. The two users named Doe are split by first name, Adam (2)
        ' before Jane (1). Users 4 and 5 are excluded.
        Assert.Equal({3, 2, 1}, m_service.GetTaylorHall().Select(Function(p) p.UserID))
    End Sub

    <Fact> Public Sub GetPeopleByGroupListsWebPeopleOfAnyOfTheGroups()
        For id As Integer = 1 To 3
            AddPerson(id, "p" & id, "Person" & id, "P")
            ' @p0 is used twice, so user n gets web group n.
            Exec("INSERT INTO [Directory.profiles] (userID, web_groupID) VALUES (@p0, @p0)", id)
        Next
        AddPerson(4, "hidden", "Hidden", "H", web:=False)
        ' Hidden user 4 is in web group 2, so GetPeopleByGroup(2) must still return only user 2.
        Exec("INSERT INTO [Directory.profiles] (userID, web_groupID) VALUES (4, 2)")
        Assert.Equal({2}, m_service.GetPeopleByGroup(2).Select(Function(p) p.UserID))
        ' The array overload matches any of the groups, and group 2's user is left out.
        Assert.Equal({1, 3}, m_service.GetPeopleByGroup({1, 3}).Select(Function(p) p.UserID))
    End Sub

    <Fact> Public Sub AnEmptyIdArrayGivesAnEmptyList()
        AddJane()
        ' Empty arrays must give empty results, not an error, even though a matching person
        ' exists.
        Assert.Empty(m_service.GetPeopleByGroup(New Integer() {}))
        Assert.Empty(m_service.GetPeopleByMedia(New Integer() {}))
    End Sub

    <Fact> Public Sub GetPeopleByMediaListsEnabledPeopleLinkedToAnyOfTheMedia()
        AddPerson(1, "a", "Alpha", "A")
        AddPerson(2, "b", "Beta", "B", web:=False)
        AddPerson(3, "c", "Gamma", "C", enabled:=False)
        AddPerson(4, "d", "Delta", "D")
        Exec("INSERT INTO [Directory.media_users] (userID, mediaID) VALUES (1, 10), (2, 11), (3, 10), (4, 12)")
        ' For medium 10, disabled user 3 is excluded.
        Assert.Equal({1}, m_service.GetPeopleByMedia(10).Select(Function(p) p.UserID))
        ' User 2 is hidden from the web yet listed, so GetPeopleByMedia filters on enabled only.
        Assert.Equal({1, 2}, m_service.GetPeopleByMedia({10, 11}).Select(Function(p) p.UserID))
    End Sub

    <Fact> Public Sub GetPeopleByResearchListsWebPeopleOfWebGroupOneOnTheTopic()
        AddPerson(1, "a", "Alpha", "A")
        AddPerson(2, "b", "Beta", "B")
        AddPerson(3, "c", "Gamma", "C", web:=False)
        Exec("INSERT INTO [Directory.profiles] (userID, web_groupID) VALUES (1, 1), (2, 4), (3, 1)")
        Exec("INSERT INTO [Research.people] (userID, topicID) VALUES (1, 7), (2, 7), (3, 7), (1, 8)")
        ' User 2 is in web group 4 and user 3 is hidden from the web, so only user 1 remains. User
        ' 1's second topic, 8, is not involved.
        Assert.Equal({1}, m_service.GetPeopleByResearch(7).Select(Function(p) p.UserID))
    End Sub

    <Fact> Public Sub SaveWritesWhatGetPersonDTOReadsBackAndDropsWhatTheListsDrop()
        AddPerson(1, "jdoe", "Doe", "Jane")
        Exec("INSERT INTO [DeptAdmin.opAreas] (opAreaID, descr, sortIndex, isActive) VALUES (1, 'IT', 10, 1), (2, 'Payroll', 20, 1)")
        ' User 1 has no profile row, yet the DTO's lists are expected to exist, since items are
        ' added to them below.
        Dim person As DirectoryPersonPersistDTO = m_service.GetPersonDTO(1)
        Assert.Equal("jdoe", person.Username)
        person.Title = "Lecturer"
        person.PhotoID = 9
        person.WebGroupID = 3
        person.spouse = "Sam"
        person.drabezoEduPVI = "PVI-1"
        person.Addresses.Add(New DirectoryAddressPersistDTO With {.addressTypeID = 1, .addressLine1 = "210 Taylor Hall", .city = "Springfield"})
        person.Addresses.Add(New DirectoryAddressPersistDTO With {.addressTypeID = 2, .addressLine1 = "3 Elm St"})
        person.PhoneNumbers.Add(New DirectoryPhonePersistDTO With {.phoneNumberTypeID = 1, .number = "555-0100"})
        person.OperationalAreas.Add(New OperationalAreaMemberPersistDTO With {.opAreaID = 1, .responsibilities = "Help desk"})
        person.OperationalAreas.Add(New OperationalAreaMemberPersistDTO With {.opAreaID = 2, .responsibilities = "Checks"})
        person.Media.Add(4)
        ' One Save writes the profile fields plus addresses, phones, operational areas and media.
        m_service.Save(person)

        Dim saved As DirectoryPersonPersistDTO = m_service.GetPersonDTO(1)
        Assert.Equal({"Lecturer", "Sam", "PVI-1"}, {saved.Title, saved.spouse, saved.drabezoEduPVI})
        Assert.Equal(9, saved.PhotoID)
        Assert.Equal(3, saved.WebGroupID)
        Assert.Equal({"210 Taylor Hall", "3 Elm St"}, saved.Addresses.Select(Function(a) a.addressLine1))
        Assert.Equal("555-0100", saved.PhoneNumbers.Single().number)
        Assert.Equal({"Help desk", "Checks"}, saved.OperationalAreas.OrderBy(Function(a) a.opAreaID).Select(Function(a) a.responsibilities))
        ' Media ids come back as Short, hence 4S.
        Assert.Equal({4S}, saved.Media)

        saved.Addresses.RemoveAt(1)
        saved.Addresses(0).city = "Urbana"
        saved.PhoneNumbers.Clear()
        saved.OperationalAreas.RemoveAt(saved.OperationalAreas.IndexOf(saved.OperationalAreas.First(Function(a) a.opAreaID = 2)))
        saved.Media.Clear()
        ' Each list sent is the complete set. Removed items must disappear from the database and
        ' the edited address must be updated.
        m_service.Save(saved)

        Dim again As DirectoryPersonPersistDTO = m_service.GetPersonDTO(1)
        Assert.Equal("Urbana", again.Addresses.Single().city)
        Assert.Empty(again.PhoneNumbers)
        Assert.Equal(1S, again.OperationalAreas.Single().opAreaID)
        Assert.Empty(again.Media)
        ' Two saves leave a single profile row, so the second save updated it rather than
        ' inserting another.
        Assert.Equal(1L, Exec("SELECT COUNT(*) FROM [Directory.profiles]"))
    End Sub
End Class
