Imports GARROLIX.Directory.DTO
Imports GARROLIX.Directory.Services

''' <summary>
''' Jane and Adam exist in every test, along with three courses that the course links can refer to.
''' </summary>
Public Class WebPersonServiceTests
    Inherits DatabaseTest

    Public Sub New()
        AddPerson(1, "jdoe", "Doe", "Jane")
        AddPerson(2, "adoe", "Doe", "Adam")
        Exec("INSERT INTO [Instruction.courses] (courseID, title) VALUES (101, 'Micro'), (102, 'Macro'), (103, 'Trade')")
    End Sub

    <Fact> Public Sub SaveStoresWhatGetPersonDTOReadsBack()
        Dim service As New WebPersonService()
        ' For a person who has no profile, affiliations, links or courses yet, GetPersonDTO
        ' returns lists that can be added to directly.
        Dim person As WebPersonPersistDTO = service.GetPersonDTO(1)
        Assert.Equal({"jdoe", "Jane Doe"}, {person.Username, person.DisplayName})
        person.Affiliations.Add(New WebAffiliationPersistDTO With {.title = "Fellow", .organization = "NBER"})
        ' The optional extra field is set so that it can be shown to make the round trip.
        person.WebLinks.Add(New WebLinkPersistDTO With {.linkText = "Home", .link = "http://example.edu/~jdoe", .extra = "x"})
        ' The courses are added as 102 then 101, and they read back ascending.
        person.courses.Add(102)
        person.courses.Add(101)
        person.Narrative = "Narrative"
        person.GoogleScholar = "gs"
        ' ShowEmail reads back True when it is not set, so setting it to False shows the flag is
        ' really stored.
        person.ShowEmail = False
        service.Save(person)

        Dim saved As WebPersonPersistDTO = service.GetPersonDTO(1)
        Assert.Equal("NBER", saved.Affiliations.Single().organization)
        Assert.Equal({"Home", "http://example.edu/~jdoe", "x"}, {saved.WebLinks.Single().linkText, saved.WebLinks.Single().link, saved.WebLinks.Single().extra})
        Assert.Equal({101, 102}, saved.courses)
        Assert.Equal({"Narrative", "gs"}, {saved.Narrative, saved.GoogleScholar})
        Assert.False(saved.ShowEmail)
    End Sub

    <Fact> Public Sub SavingTwiceUpdatesAndDropsWhatTheListsDropAndKeepsOtherPeoplesRows()
        ' Adam has an affiliation, a link and a course link. Each must still be there after Jane's
        ' two saves.
        Exec("INSERT INTO [WIP.affiliations] (userID, title, organization, sortIndex) VALUES (2, 'Member', 'AEA', 10)")
        Exec("INSERT INTO [WIP.links] (userID, linkText, link, sortIndex) VALUES (2, 'Adam', 'http://a', 10)")
        Exec("INSERT INTO [Instruction.courseInstructors] (userID, courseID) VALUES (2, 101)")
        Dim service As New WebPersonService()
        Dim person As WebPersonPersistDTO = service.GetPersonDTO(1)
        person.Affiliations.Add(New WebAffiliationPersistDTO With {.title = "Fellow", .organization = "NBER"})
        person.Affiliations.Add(New WebAffiliationPersistDTO With {.title = "Editor", .organization = "AER"})
        person.WebLinks.Add(New WebLinkPersistDTO With {.linkText = "One", .link = "http://1"})
        person.WebLinks.Add(New WebLinkPersistDTO With {.linkText = "Two", .link = "http://2"})
        ' The whole course list is replaced, so Save must work from the list's contents rather
        ' than from additions.
        person.courses = New List(Of Integer) From {101, 103}
        service.Save(person)

        Dim saved As WebPersonPersistDTO = service.GetPersonDTO(1)
        ' Removing the first affiliation moves Editor to index 0. Renaming it checks that a kept
        ' row is updated while the dropped row is deleted.
        saved.Affiliations.RemoveAt(0)
        saved.Affiliations(0).title = "Co-editor"
        ' Reversing the links gives Two then One, and Three is added after them. Save must store
        ' this new order, not the order the links were first saved in.
        saved.WebLinks = saved.WebLinks.Reverse().ToList()
        saved.WebLinks.Add(New WebLinkPersistDTO With {.linkText = "Three", .link = "http://3"})
        ' Removing 101 leaves 103, so the saved link to 101 must be deleted.
        saved.courses.Remove(101)
        saved.Interests = "Growth"
        ' This second save changes the profile's Interests. The single profile row counted
        ' afterwards shows the save updated that row.
        service.Save(saved)

        Dim again As WebPersonPersistDTO = service.GetPersonDTO(1)
        Assert.Equal({"Co-editor AER"}, again.Affiliations.Select(Function(a) a.title & " " & a.organization))
        Assert.Equal({"Two", "One", "Three"}, again.WebLinks.Select(Function(l) l.linkText))
        Assert.Equal({103}, again.courses)
        Assert.Equal("Growth", again.Interests)
        Assert.Equal(1L, Exec("SELECT COUNT(*) FROM [WIP.profiles]"))
        ' Adam's affiliation, link and course link are read through their own services to confirm
        ' that Jane's saves left them alone.
        Assert.Equal("AEA", New WebAffiliationService().GetByPersonDTO(2).Single().organization)
        Assert.Equal("Adam", New WebLinkService().GetByPersonDTO(2).Single().linkText)
        Assert.Equal({101}, New GARROLIX.Instruction.Services.InstructorCourseLinkService().GetCourseLinks(2))
    End Sub
End Class

Public Class WebProfileServiceTests
    Inherits DatabaseTest

    <Fact> Public Sub WIPCreateMakesOneProfileRowAndSaveFillsIt()
        AddPerson(1, "jdoe", "Doe", "Jane")
        Dim wip As New WIPService()
        ' Calling Create a second time for the same user leaves one profile row, as the count that
        ' follows checks.
        wip.Create(1)
        wip.Create(1)
        Assert.Equal(1L, Exec("SELECT COUNT(*) FROM [WIP.profiles] WHERE userID = 1"))
        ' Save fills the row that Create made. showPhoto is set to False and showEmail is left
        ' unset.
        Call New WebProfileService().Save(New WebProfilePersistDTO With {.userID = 1, .interests = "Trade", .personalWeb = "http://j", .narrative = "N", .education = "PhD", .officeHours = "Mon", .onLeave = "Fall", .google_scholar = "gs", .showPhoto = False})
        Dim person As WebPersonPersistDTO = New WebPersonService().GetPersonDTO(1)
        Assert.Equal({"Trade", "http://j", "N", "PhD", "Mon", "Fall", "gs"}, {person.Interests, person.personalWeb, person.Narrative, person.Education, person.OfficeHours, person.OnLeave, person.GoogleScholar})
        Assert.False(person.ShowPhoto)
        ' ShowEmail is not set on the DTO that was saved, yet it still reads back True.
        Assert.True(person.ShowEmail)
        Assert.Equal(1L, Exec("SELECT COUNT(*) FROM [WIP.profiles]"))
    End Sub
End Class

Public Class WebAffiliationServiceTests
    Inherits DatabaseTest

    <Fact> Public Sub SaveMakesThePersonsAffiliationsTheListInOrder()
        ' Person 1's existing row should be dropped by Save. Person 2's row should be untouched.
        Exec("INSERT INTO [WIP.affiliations] (userID, title, organization, sortIndex) VALUES (1, 'Old', 'Gone', 10), (2, 'Member', 'AEA', 10)")
        Dim service As New WebAffiliationService()
        Dim affiliations As IList(Of WebAffiliationPersistDTO) = New List(Of WebAffiliationPersistDTO) From {
            New WebAffiliationPersistDTO With {.title = "Fellow", .organization = "NBER"},
            New WebAffiliationPersistDTO With {.title = "Editor", .organization = "AER"}}
        ' Saving the collection makes person 1's affiliations exactly this list, in this order.
        service.Save(New WebAffiliationPersistCollection(1, affiliations))
        ' The two affiliations read back in the list's order, and the old one is gone.
        Assert.Equal({"NBER", "AER"}, service.GetByPersonDTO(1).Select(Function(a) a.organization))
        Assert.Equal("AEA", service.GetByPersonDTO(2).Single().organization)
    End Sub
End Class

Public Class WebLinkServiceTests
    Inherits DatabaseTest

    <Fact> Public Sub LinksAreSavedInListOrderAndReadByIdAccountAndPerson()
        AddPerson(1, "jdoe", "Doe", "Jane")
        AddPerson(2, "adoe", "Doe", "Adam")
        ' Jane's old link should be replaced by Save. Adam's link should stay.
        Exec("INSERT INTO [WIP.links] (userID, linkText, link, sortIndex) VALUES (1, 'Old', 'http://old', 10), (2, 'Adam', 'http://a', 10)")
        Dim service As New WebLinkService()
        Dim links As IList(Of WebLinkPersistDTO) = New List(Of WebLinkPersistDTO) From {
            New WebLinkPersistDTO With {.linkText = "CV", .link = "http://cv", .extra = "pdf"},
            New WebLinkPersistDTO With {.linkText = "Blog", .link = "http://blog"}}
        service.Save(New WebLinkPersistCollection(1, links))

        Dim saved As IList(Of WebLinkPersistDTO) = service.GetByPersonDTO(1)
        Assert.Equal({"CV", "Blog"}, saved.Select(Function(l) l.linkText))
        Dim byUser As IList(Of WebLinkDTO) = service.GetByUser("jdoe")
        Assert.Equal({"CV", "Blog"}, byUser.Select(Function(l) l.linkText))
        ' sortIndex increases with position in the saved list.
        Assert.True(byUser(0).sortIndex < byUser(1).sortIndex)
        ' The linkID filled in by GetByPersonDTO is the key GetDTO reads by.
        Dim one As WebLinkDTO = service.GetDTO(saved(0).linkID)
        Assert.Equal({"1", "CV", "http://cv", "pdf"}, {one.userID.ToString(), one.linkText, one.link, one.extra})
        ' GetByUser looks links up by account name and returns only that person's links.
        Assert.Equal("Adam", service.GetByUser("adoe").Single().linkText)
    End Sub
End Class

Public Class WebGroupServiceTests
    Inherits DatabaseTest

    Public Sub New()
        AddPerson(1, "jdoe", "Doe", "Jane")
        ' The sortIndex values run opposite to the group IDs, and Retired is inactive.
        Exec("INSERT INTO [Directory.web_groups] (groupID, descr, isActive, sortIndex) VALUES (1, 'Faculty', 1, 20), (2, 'Staff', 1, 10), (3, 'Retired', 0, 5)")
    End Sub

    <Fact> Public Sub GroupsAreReadActiveInOrderByIdAndByPerson()
        Exec("INSERT INTO [Directory.profiles] (userID, web_groupID) VALUES (1, 1)")
        Dim service As New WebGroupService()
        ' Staff (10) comes before Faculty (20), and Retired is left out because it is inactive.
        Assert.Equal({"Staff", "Faculty"}, service.GetActive().Select(Function(g) g.Description))
        ' GetGroup still reads the inactive group by its ID.
        Dim retired As WebGroup = service.GetGroup(3)
        Assert.Equal({"Retired", "False", "5"}, {retired.Description, retired.IsActive.ToString(), retired.SortIndex.ToString()})
        Assert.Equal(1, service.GetGroupByPerson("jdoe").GroupID)
        ' An account with no profile row gets Nothing back.
        Assert.Null(service.GetGroupByPerson("nobody"))
    End Sub

    <Fact> Public Sub MemberSaveMakesThePersonsGroupsTheListAndKeepsOtherPeoples()
        ' Jane starts in group 3. Adam's row in group 1 must survive both of Jane's saves.
        Exec("INSERT INTO [WIP.groupMembers] (userID, groupID, attribute) VALUES (1, 3, 'old'), (2, 1, 'Adam')")
        Dim service As New WebGroupMemberService()
        Dim members As IList(Of WebGroupMemberPersistDTO) = service.GetByPersonDTO(1)
        ' members(0) is Jane's existing group 3 row, edited in place, and the group 1 row is added
        ' after it.
        members(0).attribute = "emeritus"
        members.Add(New WebGroupMemberPersistDTO With {.groupID = 1, .attribute = "chair"})
        service.Save(New WebGroupMemberPersistCollection(1, members))
        ' The rows read back ordered by groupID, 1 before 3, not in the order of the list that was
        ' saved.
        Assert.Equal({"1 chair", "3 emeritus"}, service.GetByPersonDTO(1).Select(Function(m) m.groupID & " " & m.attribute))

        ' members(1) is the added group 1 row. Saving a list of only that row drops Jane's group 3
        ' membership.
        service.Save(New WebGroupMemberPersistCollection(1, {members(1)}))
        Assert.Equal(1, service.GetByPersonDTO(1).Single().groupID)
        Assert.Equal("Adam", service.GetByPersonDTO(2).Single().attribute)
    End Sub
End Class
