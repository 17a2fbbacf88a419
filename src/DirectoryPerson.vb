Imports System.Runtime.Serialization
Imports GARROLIX.Instruction

''' <summary>
''' The full data object holding everything about a person. Is not normally cached. Check to see of the public calls are using <see cref="DirectoryPersonKiosk"/> instead
''' </summary>
<DataContract()> _
Public Class DirectoryPerson

    ''' <summary>
    ''' Strings start empty rather than Nothing, so callers can compare and concatenate without
    ''' null checks.
    ''' </summary>
    Public Sub New()
        Me.UserID = -1

        ' PhotoID uses -1 here, while DirectoryPersonKiosk uses a PhotoID with no value. Code
        ' copying between the two has to handle both forms.
        Me.PhotoID = -1
        ' New records start enabled, with photo and email shown. Whoever loads a person must
        ' clear these flags to hide them.
        Me.IsEnabled = true
        Me.ShowPhoto = true
        Me.ShowEmail = true

        Me.LastName = ""
        Me.FirstName = ""
        Me.MiddleName = ""
        Me.DisplayName = ""
        ' The lowercase name sAMAccountName is also the serialized member name. Renaming the
        ' property changes the contract clients see.
        Me.sAMAccountName = ""
        Me.Email = ""
        Me.MobilePhone = ""
        ' HomeAddress is the only reference member still Nothing once the constructor
        ' finishes, so check it before use.
        Me.HomeAddress = Nothing
        Me.HomePhone = ""
        Me.OfficePhone = Nothing
        Me.OfficeAddress = Nothing
        Me.Affiliations = Nothing
        Me.WebGroup = ""
        ' PVI, HRSEmplID and SSN carry no DataMember attribute, so the data contract
        ' serializer leaves them out of every message and they stay inside the service. Adding
        ' the attribute would send them to kiosk clients.
        Me.PVI = ""
        Me.HRSEmplID = ""
        Me.SSN = ""
        Me.OfficeHours = ""
        Me.OnLeave = ""
        Me.Interests = ""
        Me.Education = ""
        Me.Narrative = ""
        Me.Title = ""
        Me.Attribute = ""

        ' These replace the Nothing assigned above, so the three collections are never Nothing
        ' on a new object and callers can Add at once. OfficePhone and OfficeAddress are
        ' separate lists, and nothing here pairs their entries by index.
        Me.OfficeAddress = New List(Of DirectoryAddress)
        Me.Affiliations = New List(Of Affiliation)
        Me.OfficePhone = New List(Of String)
    End Sub

    ''' <summary>
    ''' The person object's unique ID in the database.
    ''' </summary>
    <DataMember()> Public Property UserID As Integer

    ''' <summary>
    ''' The picture associated with the person for this directory. (don't use this data, use the photo ID the private photo data call)
    ''' </summary>
    <DataMember()> Public Property PhotoID As Integer

    ''' <summary>
    ''' If this record is active and available to be used.
    ''' </summary>
    ''' <remarks>Many of our calls already exclude non-enabled people, so either check the call, or check this flag for future use in new places.</remarks>
    <DataMember()> Public Property IsEnabled As Boolean

    ''' <summary>
    ''' Custom flag to set is a photo should be shown along with this record.
    ''' </summary>
    ''' <remarks>Some places won't show the photo, no matter what. Not to be confused with having no photo associated with the person. (for that null == no photo)</remarks>
    <DataMember()> Public Property ShowPhoto As Boolean

    ''' <summary>
    ''' Toggle if the email associated with the person should be showing.
    ''' </summary>
    <DataMember()> Public Property ShowEmail As Boolean

    ''' <summary>
    ''' The last name of this person in the directory.
    ''' </summary>
    <DataMember()> Public Property LastName As String

    ''' <summary>
    ''' The first name of this person in the directory.
    ''' </summary>
    <DataMember()> Public Property FirstName As String

    ''' <summary>
    ''' The middle name, or initial, or all middle names (combined, not in a collection)
    ''' </summary>
    <DataMember()> Public Property MiddleName As String

    ''' <summary>
    ''' The preferred way we will use to refer to this person in text. (aka mr. smith prefers "bobby" so Bobby Smith would appear, instead of Sammuel R. Smith Jr.)
    ''' </summary>
    <DataMember()> Public Property DisplayName As String

    ''' <summary>
    ''' An account name associated with this record. Data could be from an LDAP system, or just room A12 clinical area.
    ''' </summary>
    <DataMember()> Public Property sAMAccountName As String


    ''' <summary>
    ''' The email associated with the record. (again, don't make this EVERYONE's email, but more the "contact me" email)
    ''' </summary>
    <DataMember()> Public Property Email As String

    ''' <summary>
    ''' The mobile phone associated with this account.
    ''' </summary>
    <DataMember()> Public Property MobilePhone As String

    ''' <summary>
    ''' The home address associated with this person. Not used in public settings.
    ''' </summary>
    <DataMember()> Public Property HomeAddress As DirectoryAddress

    ''' <summary>
    ''' A home phone for a user. Not used in a public setting.
    ''' </summary>
    <DataMember()> Public Property HomePhone As String


    ''' <summary>
    ''' One person can have many offices in a school.
    ''' </summary>
    ''' <remarks>Extra data kept: banner code, banner name, banner order sort, bit for if it is primary.</remarks>
    <DataMember()> Public Property OfficePhone As IList(Of String)

    ''' <summary>
    ''' One person can have many offices in a school.
    ''' </summary>
    ''' <remarks>The only quality that could be lost in an office address vs an office phone is if the address is shared, should they have the same office in two buildings (i.e. common office), then the one to one match of code to address will be lost.</remarks>
    <DataMember()> Public Property OfficeAddress As IList(Of DirectoryAddress)

    ''' <summary>
    ''' A list of affiliations for this person.
    ''' </summary>
    ''' <remarks>affiliations can be as simple as a faculty member or as technical as undergraduate. Not all affilations are the best way to recognize someone. (affiliations should not be predatory, non-causal, or imply special rights)</remarks>
    <DataMember()> Public Property Affiliations As IList(Of Affiliation)


    ''' <summary>
    ''' We no longer have a good way to set up a web group to be a sub setting of a webgroup, so everyone is forced to be in the same web group here.
    ''' </summary>
    <DataMember()> Public Property WebGroup As String

    ''' <summary>
    ''' A web link un related to the link table.
    ''' </summary>
    ''' <remarks>Sometimes a web link is just an even older web link</remarks>
    Public Property PVI As String

    ''' <summary>
    ''' An old HRS link internal ID.
    ''' </summary>
    Public Property HRSEmplID As String

    ''' <summary>
    ''' Not to be trusted social security number. Never return, just used internally to gather data and then assigned to a document.
    ''' </summary>
    Public Property SSN As String


    ''' <summary>
    ''' The office hours of this person.
    ''' </summary>
    <DataMember()> Public Property OfficeHours As String

    ''' <summary>
    ''' This person is going to be out of the office for <i>some</i> reason.
    ''' </summary>
    <DataMember()> Public Property OnLeave As String

    ''' <summary>
    ''' Notes about this person's interests. Could be a list of normalized topics.
    ''' </summary>
    <DataMember()> Public Property Interests As String
    ''' <summary>
    ''' Notes about this person's education. Could be a list of normalized topics. Could be a list of parsable degree codes and interest codes.
    ''' </summary>
    <DataMember()>
    Public Property Education As String

    ''' <summary>
    ''' A string of text left for the person to fill out. Could be just a mess as to the contents.
    ''' </summary>
    <DataMember()>
    Public Property Narrative As String

    ''' <summary>
    ''' A string holding the persons current title. That title (Assistant professor of basket weaving) helps clarify the persons current place in the department.
    ''' </summary>
    <DataMember()>
    Public Property Title As String

    ''' <summary>
    ''' An old kiosk member.
    ''' </summary>
    <DataMember()>
    Public Property Attribute As String

End Class
