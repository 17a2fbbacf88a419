Imports GARROLIX.Directory.DTO
Imports GARROLIX.Directory.Services

''' <summary>
''' Every test here starts from the constructor's rows: three degrees, one of them inactive, and web
''' group 4.
''' </summary>
Public Class WebGradPersonServiceTests
    Inherits DatabaseTest

    Public Sub New()
        ' The sortIndex values run against the IDs, so a query ordered by sortIndex (MA at 10,
        ' then PhD at 20) gives a different result from one ordered by degreeID. MPhil has
        ' isActive 0, so it can show whether inactive degrees are filtered out.
        Exec("INSERT INTO [WIP.degrees] (degreeID, descr, isActive, sortIndex) VALUES (1, 'PhD', 1, 20), (2, 'MA', 1, 10), (3, 'MPhil', 0, 5)")
        ' Group 4 is the group whose description JobMarketByDegree is expected to report as
        ' WebGroup for the people assigned to it.
        Exec("INSERT INTO [Directory.web_groups] (groupID, descr, isActive, sortIndex) VALUES (4, 'Graduate Students', 1, 40)")
    End Sub

    <Fact> Public Sub GetActiveAndGetDegreeReadDegrees()
        Dim service As New GradDegreeService()
        ' GetActive must leave out MPhil, whose isActive is 0, and put MA (sortIndex 10) before
        ' PhD (sortIndex 20), even though MA has the higher ID.
        Assert.Equal({"MA", "PhD"}, service.GetActive().Select(Function(d) d.Description))
        ' GetDegree still returns the inactive MPhil, so it reads by ID without filtering on
        ' isActive.
        Dim degree As GradDegree = service.GetDegree(3)
        ' Each field is turned into a string so that one array assertion can check values of mixed
        ' types.
        Assert.Equal({"3", "MPhil", "False", "5"}, {degree.DegreeID.ToString(), degree.Description, degree.IsActive.ToString(), degree.SortIndex.ToString()})
    End Sub

    <Fact> Public Sub SaveStoresTheGradAndWebProfileThatGetPersonDTOReadsBack()
        AddPerson(1, "jdoe", "Doe", "Jane")
        Dim service As New WebGradPersonService()
        ' Person 1 has no grad or web profile rows yet, and GetPersonDTO still returns a DTO
        ' filled from the person's account.
        Dim person As WebGradPersonPersistDTO = service.GetPersonDTO(1)
        Assert.Equal("jdoe", person.Username)
        person.Fields = "Labor"
        person.personalWeb = "http://j"
        person.Education = "BA"
        person.ListOnJobMarketSite = True
        person.DegreeID = 2
        person.Advisors = "Smith"
        person.JobMarketPaperTitle = "Paper"
        person.JobMarketPaperLink = "http://paper"
        person.JobMarketApproval = 3
        ' The first save creates the grad and web profile rows that this person does not have yet.
        service.Save(person)
        person.Advisors = "Smith, Jones"
        ' The second save must update the rows that the first save wrote; the count checks at the
        ' end would catch a second inserted row.
        service.Save(person)

        Dim saved As WebGradPersonPersistDTO = service.GetPersonDTO(1)
        Assert.Equal({"Labor", "http://j", "BA", "Smith, Jones", "Paper", "http://paper"}, {saved.Fields, saved.personalWeb, saved.Education, saved.Advisors, saved.JobMarketPaperTitle, saved.JobMarketPaperLink})
        ' DegreeID and JobMarketApproval are compared as Short values, hence the S suffix on the
        ' expected literals.
        Assert.Equal({2S, 3S}, {saved.DegreeID, saved.JobMarketApproval})
        Assert.True(saved.ListOnJobMarketSite)
        ' Both tables hold exactly one row after the two saves, so Save updates an existing row
        ' instead of adding one.
        Assert.Equal(1L, Exec("SELECT COUNT(*) FROM [WIP.grad_profiles]"))
        Assert.Equal(1L, Exec("SELECT COUNT(*) FROM [WIP.profiles]"))
    End Sub

    ''' <summary>
    ''' All five people are flagged for the job market. Person 3 has approval 1, person 4 is
    ''' disabled and person 5 holds degree 2. That leaves only persons 1 and 2 for degree 1 with
    ''' approval 3.
    ''' </summary>
    <Fact> Public Sub JobMarketByDegreeListsOnlyApprovedEnabledPeopleOfThatDegree()
        AddPerson(1, "jdoe", "Doe", "Jane")
        AddPerson(2, "zabbot", "Abbot", "Zed")
        AddPerson(3, "pending", "Able", "Pending")
        AddPerson(4, "off", "Able", "Off", enabled:=False)
        AddPerson(5, "ma", "Able", "Ma")
        ' Only persons 1 and 2 are put in web group 4, which gives them the group description the
        ' result is checked for.
        Exec("INSERT INTO [Directory.profiles] (userID, web_groupID) VALUES (1, 4), (2, 4)")
        Exec("INSERT INTO [WIP.grad_profiles] (userID, list_jobmarket, degreeID, advisors, jobmarket_approval) VALUES (1, 1, 1, 'Smith', 3), (2, 1, 1, NULL, 3), (3, 1, 1, NULL, 1), (4, 1, 1, NULL, 3), (5, 1, 2, NULL, 3)")
        Dim people As IList(Of WebGradPerson) = New WebGradPersonService().JobMarketByDegree(1)
        ' The result comes back by last name: Abbot (user 2) before Doe (user 1), which is the
        ' reverse of ID order.
        Assert.Equal({2, 1}, people.Select(Function(p) p.UserID))
        ' people(1) is Jane Doe, whose row brings together the degree description, the web group
        ' description, her advisors and her account name.
        Assert.Equal({"PhD", "Graduate Students", "Smith", "jdoe"}, {people(1).DegreeDescription, people(1).WebGroup, people(1).Advisors, people(1).sAMAccountName})
        ' The PhD's sortIndex of 20 is carried along as a Short.
        Assert.Equal(20S, people(1).DegreeSortIndex)
    End Sub

    <Fact> Public Sub GradProfileSaveWritesOneRowPerPerson()
        Dim service As New WebGradProfileService()
        ' The first save creates the grad profile row for user 1, with advisors set.
        service.Save(New WebGradProfilePersistDTO With {.userID = 1, .degreeID = 1, .jobmarket_approval = 1, .advisors = "Smith"})
        ' The second save for the same user replaces degree, approval and the listing flag, and it
        ' sets no advisors.
        service.Save(New WebGradProfilePersistDTO With {.userID = 1, .degreeID = 2, .jobmarket_approval = 3, .list_jobmarket = False})
        ' The columns are joined into one string so that a single scalar Exec checks them all; a
        ' list_jobmarket of False is stored as 0.
        Assert.Equal("2|3|0|", Exec("SELECT degreeID || '|' || jobmarket_approval || '|' || list_jobmarket || '|' || advisors FROM [WIP.grad_profiles] WHERE userID = 1"))
        Assert.Equal(1L, Exec("SELECT COUNT(*) FROM [WIP.grad_profiles]"))
    End Sub
End Class

''' <summary>
''' Jane belongs to web group 1 and has a one-byte CV. Grad belongs to group 4 and has a grad
''' profile but no CV.
''' </summary>
Public Class WebInformationServiceTests
    Inherits DatabaseTest

    Public Sub New()
        AddPerson(1, "jdoe", "Doe", "Jane")
        AddPerson(2, "grad", "Student", "Grad")
        Exec("INSERT INTO [Directory.profiles] (userID, web_groupID) VALUES (1, 1), (2, 4)")
        Exec("INSERT INTO [WIP.degrees] (degreeID, descr, isActive, sortIndex) VALUES (1, 'PhD', 1, 10)")
        ' Any non-null cv blob, here a single byte, is enough for HasCV to be True; Grad's NULL cv
        ' makes it False.
        Exec("INSERT INTO [WIP.profiles] (userID, personalWeb, education, google_scholar, cv) VALUES (1, 'http://j', 'PhD', 'gs', X'01'), (2, 'http://g', 'BA', NULL, NULL)")
        Exec("INSERT INTO [WIP.grad_profiles] (userID, list_jobmarket, degreeID, advisors, jobmarket_paper_title, jobmarket_paper_link, jobmarket_approval) VALUES (2, 0, 1, 'Smith', 'Paper', 'http://p', 3)")
    End Sub

    <Fact> Public Sub GetDetailReadsTheProfileWithCoursesAndLinks()
        Exec("INSERT INTO [Instruction.courses] (courseID, title) VALUES (101, 'Micro'), (102, 'Macro')")
        ' Jane's course rows are inserted out of order, and user 2 also teaches 101. The detail
        ' must therefore filter by user and sort the courses.
        Exec("INSERT INTO [Instruction.courseInstructors] (userID, courseID) VALUES (1, 102), (1, 101), (2, 101)")
        ' The links are inserted with their sortIndex values reversed, so reading them back as CV
        ' (10) then Blog (20) shows they are sorted by sortIndex.
        Exec("INSERT INTO [WIP.links] (userID, linkText, link, sortIndex) VALUES (1, 'Blog', 'http://b', 20), (1, 'CV', 'http://c', 10)")
        Dim detail As WebInformationDetail = New WebInformationService().GetDetail("jdoe")
        Assert.Equal(1, detail.UserID)
        Assert.True(detail.HasCV)
        Assert.Equal({"http://j", "PhD", "gs"}, {detail.PersonalWebsite, detail.Education, detail.GoogleScholar})
        ' Micro comes before Macro here, which is not alphabetical. The courses are therefore
        ' ordered by courseID, 101 then 102, not by title.
        Assert.Equal({"Micro", "Macro"}, detail.Courses.Select(Function(c) c.Title))
        Assert.Equal({101, 102}, detail.Courses.Select(Function(c) c.CourseID))
        Assert.Equal({"CV", "Blog"}, detail.Links.Select(Function(l) l.linkText))
    End Sub

    <Fact> Public Sub GetGradDetailReadsOnlyPeopleOfWebGroupFour()
        Dim service As New WebInformationService()
        Dim detail As WebInformationGradDetail = service.GetGradDetail("grad")
        Assert.Equal(2, detail.UserID)
        Assert.False(detail.HasCV)
        ' list_jobmarket 0 reads back as False.
        Assert.False(detail.ListOnJobMarketSite)
        Assert.Equal({"http://g", "BA", "PhD", "Smith", "Paper", "http://p"}, {detail.PersonalWebsite, detail.Education, detail.Degree, detail.Advisors, detail.JobMarketPaperTitle, detail.JobMarketPaperLink})
        ' jdoe has a full profile but belongs to group 1, so GetGradDetail returns Nothing for
        ' him.
        Assert.Null(service.GetGradDetail("jdoe"))
    End Sub
End Class

Public Class WebCVServiceTests
    Inherits DatabaseTest

    ''' <summary>
    ''' One person goes through the whole CV cycle: no CV, then a save, a read, a delete and a check
    ''' that it is gone.
    ''' </summary>
    <Fact> Public Sub SaveGetCVHasCVAndDelete()
        AddPerson(1, "jdoe", "Doe", "Jane")
        Dim service As New WebCVService()
        Assert.False(service.HasCV(1))
        ' UniqueID carries the user ID that the CV is stored under.
        service.Save(New FileUploadDTO With {.UniqueID = 1, .FileName = "cv.pdf", .Data = {1, 2, 3}})
        Assert.True(service.HasCV(1))
        Assert.Equal(New Byte() {1, 2, 3}, service.GetCV(1))
        service.Delete(1)
        Assert.False(service.HasCV(1))
        ' Delete clears the CV but keeps the profile row that Save created.
        Assert.Equal(1L, Exec("SELECT COUNT(*) FROM [WIP.profiles]"))
        ' After Delete, GetCV returns Nothing rather than an empty array.
        Assert.Null(service.GetCV(1))
    End Sub
End Class

Public Class CourseServiceTests
    Inherits DatabaseTest

    <Fact> Public Sub CourseLinksAreSavedAndReadByPersonAndByInstructorAccount()
        AddPerson(1, "jdoe", "Doe", "Jane")
        AddPerson(2, "adoe", "Doe", "Adam")
        Exec("INSERT INTO [Instruction.courses] (courseID, title) VALUES (101, 'Micro'), (102, 'Macro'), (103, 'Trade')")
        ' Jane starts out linked to course 103, which her saved list {102, 101} does not contain,
        ' so Save has to remove that link.
        Exec("INSERT INTO [Instruction.courseInstructors] (userID, courseID) VALUES (1, 103), (2, 101)")
        Dim links As New GARROLIX.Instruction.Services.InstructorCourseLinkService()
        Dim person As New WebPersonPersistDTO With {.UserID = 1, .courses = New List(Of Integer) From {102, 101}}
        links.Save(New GARROLIX.Instruction.InstructorCourseLinkDTO(person))
        ' GetCourseLinks returns the IDs in ascending order, although the list gave 102 first.
        Assert.Equal({101, 102}, links.GetCourseLinks(1))
        ' Micro (101) comes before Macro (102), and Trade (103) is absent. This shows the old link
        ' was removed and that results are ordered by courseID.
        Assert.Equal({"Micro", "Macro"}, New GARROLIX.Instruction.Services.CourseService().GetByInstructor("jdoe").Select(Function(c) c.Title))

        person.courses.Clear()
        ' An empty course list removes all of Jane's links.
        links.Save(New GARROLIX.Instruction.InstructorCourseLinkDTO(person))
        Assert.Empty(links.GetCourseLinks(1))
        ' Adam's link to 101 survives Jane's save, so Save only touches the given user's rows.
        Assert.Equal({101}, links.GetCourseLinks(2))
    End Sub
End Class

Public Class USStateServiceTests
    Inherits DatabaseTest

    <Fact> Public Sub AStateSavedNewIsInsertedOnceAndThenUpdated()
        ' Alabama takes id 1, so the state saved next is expected to get id 2.
        Exec("INSERT INTO [Lookup.us_states] (id, name, abbreviation, fips_state) VALUES (1, 'Alabama', 'AL', '01')")
        Dim service As New USStateService()
        Dim state As New USStateDTO With {.name = "Illinois", .abbreviation = "IL", .country = "US", .type = "state", .sort = 17, .fips_state = "17", .census_region_name = "Midwest", .circuit_court = "7"}
        service.Save(state)
        ' Saving a new DTO writes the generated id back into its UniqueID.
        Assert.Equal(2, state.UniqueID)
        Dim read As USStateDTO = service.GetDTO(2)
        Assert.Equal({"Illinois", "IL", "US", "state", "17", "17", "Midwest", "7"}, {read.name, read.abbreviation, read.country, read.type, read.sort.ToString(), read.fips_state, read.census_region_name, read.circuit_court})

        read.notes = "Prairie State"
        ' read has UniqueID 2, so this save updates that row; the count of 2 that follows shows no
        ' new row was inserted.
        service.Save(read)
        Assert.Equal("Prairie State", service.GetDTO(2).notes)
        Assert.Equal(2L, Exec("SELECT COUNT(*) FROM [Lookup.us_states]"))
        Dim brief As USStateBrief = service.GetBrief(2)
        Assert.Equal({"2", "Illinois", "IL", "17"}, {brief.id.ToString(), brief.name, brief.abbreviation, brief.fips_state})
        Assert.Equal({"Alabama", "Illinois"}, service.GetStatesBrief().Select(Function(s) s.name))
    End Sub
End Class
