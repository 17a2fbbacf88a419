Imports GARROLIX.Directory.DTO
Imports GARROLIX.Directory.Services

''' <summary>
''' Each test sees only users 1 and 2 and the three address types seeded in the constructor, on top
''' of whatever rows the test inserts itself.
''' </summary>
Public Class DirectoryAddressServiceTests
    Inherits DatabaseTest

    ''' <summary>
    ''' The constructor seeds two users with the same last name and three address types. Type 3 is
    ''' inactive, so the lookup test can show that inactive types are left out.
    ''' </summary>
    Public Sub New()
        AddPerson(1, "jdoe", "Doe", "Jane")
        AddPerson(2, "adoe", "Doe", "Adam")
        Exec("INSERT INTO [Directory.addressTypes] (addressTypeID, descr, isActive, sortIndex) VALUES (1, 'Office', 1, 10), (2, 'Home', 1, 20), (3, 'Old', 0, 30)")
    End Sub

    <Fact> Public Sub GetAddressReadsOneAddress()
        Exec("INSERT INTO [Directory.addresses] (addressID, userID, addressTypeID, addressLine1, addressLine2, city, state, postalCode, sortIndex) VALUES (40, 1, 2, '3 Elm St', 'Apt 2', 'Urbana', 'IL', '61801', 10)")
        Dim address As DirectoryAddress = New DirectoryAddressService().GetAddress(40)
        ' The comparison checks all five fields in one assertion, including that the postalCode
        ' column comes back as Zip.
        Assert.Equal({"3 Elm St", "Apt 2", "Urbana", "IL", "61801"}, {address.AddressLine1, address.AddressLine2, address.City, address.State, address.Zip})
        ' There is no row with address id 41, and the test expects Nothing rather than an
        ' exception.
        Assert.Null(New DirectoryAddressService().GetAddress(41))
    End Sub

    <Fact> Public Sub SaveStoresThePersonsAddressesAndKeepsOtherPeoples()
        ' User 2's address is the control row: saving user 1's list must leave it untouched.
        Exec("INSERT INTO [Directory.addresses] (userID, addressTypeID, addressLine1, sortIndex) VALUES (2, 1, 'Adam''s office', 10)")
        Dim service As New DirectoryAddressService()
        Dim addresses As New List(Of DirectoryAddressPersistDTO) From {
            New DirectoryAddressPersistDTO With {.addressTypeID = 1, .addressLine1 = "210 Taylor Hall", .city = "Springfield", .state = "IL", .postalCode = "62701", .country = "US"},
            New DirectoryAddressPersistDTO With {.addressTypeID = 2, .addressLine1 = "3 Elm St", .addressLine3 = "Rear"}}
        ' Neither DTO has an addressID, so both are new rows. The reads below expect them back in
        ' list order, with the office address first and the home address second.
        service.Save(New DirectoryAddressPersistCollection(1, addresses))
        Dim saved As IList(Of DirectoryAddressPersistDTO) = service.GetByPersonDTO(1)
        Assert.Equal({"210 Taylor Hall", "3 Elm St"}, saved.Select(Function(a) a.addressLine1))
        Assert.Equal({"Springfield", "IL", "62701", "US", "Rear"}, {saved(0).city, saved(0).state, saved(0).postalCode, saved(0).country, saved(1).addressLine3})

        saved(1).addressLine1 = "4 Oak St"
        ' Only the home address is passed, carrying its read-back addressID. The test expects the
        ' office row to be gone and the home row to be changed in place, with the same addressID
        ' rather than a new one.
        service.Save(New DirectoryAddressPersistCollection(1, {saved(1)}))
        Assert.Equal(saved(1).addressID, service.GetByPersonDTO(1).Single().addressID)
        Assert.Equal("4 Oak St", service.GetByPersonDTO(1).Single().addressLine1)
        Assert.Equal("Adam's office", service.GetByPersonDTO(2).Single().addressLine1)

        Dim homes As IList(Of DirectoryAddressPersistDTO) = service.GetByPersonDTO(1)
        homes.Add(New DirectoryAddressPersistDTO With {.addressTypeID = 2, .addressLine1 = "5 Pine St"})
        ' This save sends the existing row plus a new one, so the stored list becomes 4 Oak St
        ' then 5 Pine St.
        service.Save(New DirectoryAddressPersistCollection(1, homes))
        homes = service.GetByPersonDTO(1)
        ' The same two rows are sent again in reverse order. Reading back 5 Pine St first shows
        ' that the order of the saved list, not the ids or the type, decides the order returned.
        service.Save(New DirectoryAddressPersistCollection(1, {homes(1), homes(0)}))
        Assert.Equal({"5 Pine St", "4 Oak St"}, service.GetByPersonDTO(1).Select(Function(a) a.addressLine1))
    End Sub

    <Fact> Public Sub TheLookupListsAreTheActiveTypesAndTheStatesByName()
        ' Illinois is inserted first and has the higher id. Only sorting by name or abbreviation
        ' can give AL before IL.
        Exec("INSERT INTO [Lookup.us_states] (id, name, abbreviation, fips_state) VALUES (17, 'Illinois', 'IL', '17'), (1, 'Alabama', 'AL', '01')")
        Dim service As New DirectoryAddressService()
        ' The descriptions are sorted in the test so that the assertion checks which types are
        ' returned, not their order. Old is missing because it is inactive.
        Assert.Equal({"Home", "Office"}, service.GetActiveAddressTypeDTO().Select(Function(t) t.Description).OrderBy(Function(d) d))
        Assert.Equal({"AL", "IL"}, service.GetStatesBrief().Select(Function(s) s.abbreviation))
    End Sub
End Class

Public Class DirectoryAddressTypeServiceTests
    Inherits DatabaseTest

    ''' <summary>
    ''' Row 1 is seeded so that the new type has a known next id.
    ''' </summary>
    <Fact> Public Sub ATypeSavedNewIsInsertedOnceAndThenUpdated()
        Exec("INSERT INTO [Directory.addressTypes] (addressTypeID, descr, isActive, sortIndex) VALUES (1, 'Office', 1, 10)")
        Dim service As New DirectoryAddressTypeService()
        Dim type As New DirectoryAddressTypeDTO With {.Description = "Lab", .IsActive = False, .SortIndex = 30}
        service.Save(type)
        ' The DTO had no UniqueID. The test expects Save to write the new id, 2, back into the
        ' same object, as a Short.
        Assert.Equal(2S, type.UniqueID)
        Dim read As DirectoryAddressTypeDTO = service.GetDTO(2)
        ' IsActive and SortIndex are turned into strings so that one array assertion covers all
        ' three fields.
        Assert.Equal({"Lab", "False", "30"}, {read.Description, read.IsActive.ToString(), read.SortIndex.ToString()})
        ' Lab was saved with IsActive False, so only Office is listed.
        Assert.Equal({"Office"}, service.GetActiveTypeDTOs().Select(Function(t) t.Description))

        read.IsActive = True
        service.Save(read)
        ' Saving the read-back DTO, which carries UniqueID 2, must update rather than insert, so
        ' the count stays at 2. SQLite returns COUNT(*) as a 64-bit integer, hence 2L.
        Assert.Equal(2L, Exec("SELECT COUNT(*) FROM [Directory.addressTypes]"))
        ' Once Lab is active it sorts after Office by SortIndex, 10 then 30.
        Assert.Equal({"Office", "Lab"}, service.GetActiveTypeDTOs().OrderBy(Function(t) t.SortIndex).Select(Function(t) t.Description))
    End Sub
End Class

Public Class DirectoryPhoneServiceTests
    Inherits DatabaseTest

    <Fact> Public Sub SaveStoresThePersonsNumbersInListOrderAndKeepsOtherPeoples()
        AddPerson(1, "jdoe", "Doe", "Jane")
        ' User 2's number is the control row. User 1's 555-0999 is the existing row that gets
        ' edited below.
        Exec("INSERT INTO [Directory.phoneNumbers] (userID, phoneNumberTypeID, number, sortIndex) VALUES (2, 1, '555-0200', 10), (1, 1, '555-0999', 10)")
        Dim service As New DirectoryPhoneService()
        Dim numbers As IList(Of DirectoryPhonePersistDTO) = service.GetByPersonDTO(1)
        numbers(0).number = "555-0100"
        numbers.Add(New DirectoryPhonePersistDTO With {.phoneNumberTypeID = 1, .number = "555-0101"})
        numbers.Insert(0, New DirectoryPhonePersistDTO With {.phoneNumberTypeID = 2, .number = "555-0199"})
        ' The list sent is 555-0199 (type 2, new), 555-0100 (edited existing row) and 555-0101
        ' (type 1, new).
        service.Save(New DirectoryPhonePersistCollection(1, numbers))
        Dim saved As IList(Of DirectoryPhonePersistDTO) = service.GetByPersonDTO(1)
        ' The read-back order is 0100, 0101, 0199. So type 1 numbers come before the type 2 number
        ' that led the list, and the two type 1 numbers keep their list order.
        Assert.Equal({"555-0100", "555-0101", "555-0199"}, saved.Select(Function(n) n.number))
        Assert.Equal({1S, 1S, 2S}, saved.Select(Function(n) n.phoneNumberTypeID))

        ' An empty list deletes all of user 1's numbers but none of user 2's.
        service.Save(New DirectoryPhonePersistCollection(1, New List(Of DirectoryPhonePersistDTO)))
        Assert.Empty(service.GetByPersonDTO(1))
        Assert.Equal("555-0200", service.GetByPersonDTO(2).Single().number)
    End Sub
End Class

Public Class DirectoryProfileAndCampusServiceTests
    Inherits DatabaseTest

    <Fact> Public Sub SaveWritesTheProfileAndCampusRowsOnceAndThenUpdatesThem()
        AddPerson(1, "jdoe", "Doe", "Jane")
        For Each title As String In {"Professor", "Dean"}
            ' The loop saves the profile and campus rows twice, with different values. The second
            ' pass must update the first pass's rows rather than add new ones.
            Call New DirectoryProfileService().Save(New DirectoryProfilePersistDTO With {.userID = 1, .title = title, .photoID = 8, .web_groupID = 2, .faxNumber = "555-0111", .spouse = "Sam", .drabezoEduSSN = "000"})
            Call New DirectoryCampusService().Save(New DirectoryCampusPersistDTO With {.userID = 1, .drabezoEduPVI = "PVI-" & title, .drabezoEduHRSEmplid = "H1", .drabezoEduISISEmplid = "I1"})
        Next
        Dim person As DirectoryPersonPersistDTO = New DirectoryPersonService().GetPersonDTO(1)
        ' GetPersonDTO gathers profile and campus fields into one DTO. Dean and PVI-Dean are the
        ' second pass's values, which shows that the rows were updated.
        Assert.Equal({"Dean", "555-0111", "Sam", "000", "PVI-Dean", "H1", "I1"}, {person.Title, person.faxNumber, person.spouse, person.drabezoEduSSN, person.drabezoEduPVI, person.drabezoEduHRSEmplid, person.drabezoEduISISEmplid})
        Assert.Equal(8, person.PhotoID)
        Assert.Equal(2, person.WebGroupID)
        ' Each table holds one row after two saves, so neither service inserted twice.
        Assert.Equal(1L, Exec("SELECT COUNT(*) FROM [Directory.profiles]"))
        Assert.Equal(1L, Exec("SELECT COUNT(*) FROM [Directory.campus]"))
    End Sub
End Class
