' Carries a web person's profile as a data contract: names, contact details, visibility flags,
' free-text profile sections, and lists of affiliations, links and course ids. It implements
' IIdentityPerson for its user id and account name, and IInstructorCourseLink through the courses
' list. The constructor fills every field, so a new instance has no null strings or lists.
Imports System.Runtime.Serialization
Imports GARROLIX.Identity
Imports GARROLIX.Instruction

Namespace DTO
    <DataContract()>
    Public Class WebPersonPersistDTO
        Implements IInstructorCourseLink
        Implements IIdentityPerson

        ''' <summary>
        ''' Affiliations, WebLinks and courses are first set to Nothing and then replaced by empty
        ''' lists, so after construction they are empty rather than null.
        ''' </summary>
        Public Sub New()
            UserID = -1
            PhotoID = Nothing
            IsEnabled = True
            ShowPhoto = True
            ShowEmail = True
            LastName = ""
            FirstName = ""
            MiddleName = ""
            DisplayName = ""
            Username = ""
            Email = ""
            Affiliations = Nothing
            WebLinks = Nothing
            courses = Nothing
            personalWeb = ""
            OfficeHours = ""
            OnLeave = ""
            Interests = ""
            Education = ""
            Narrative = ""
            GoogleScholar = ""
            Affiliations = New List(Of WebAffiliationPersistDTO)
            WebLinks = New List(Of WebLinkPersistDTO)
            courses = New List(Of Integer)
        End Sub

        ''' <summary>
        ''' This property has no DataMember attribute, so it is left out of the serialized form and
        ''' a deserialized copy does not carry the user id.
        ''' </summary>
        Public Property UserID As Integer Implements IIdentityPerson.UserID

        <DataMember()> Public Property PhotoID As [Nullable](Of Integer)

        <DataMember()> Public Property IsEnabled As Boolean

        <DataMember()> Public Property ShowPhoto As Boolean

        <DataMember()> Public Property ShowEmail As Boolean

        <DataMember()> Public Property LastName As String

        <DataMember()> Public Property FirstName As String

        <DataMember()> Public Property MiddleName As String

        <DataMember()> Public Property DisplayName As String

        <DataMember()> Public Property Username As String Implements IIdentityPerson.Username

        <DataMember()> Public Property Email As String

        <DataMember()> Public Property Affiliations As IList(Of WebAffiliationPersistDTO)

        <DataMember()> Public Property WebLinks As IList(Of WebLinkPersistDTO)

        ''' <summary>
        ''' The lowercase names here and on personalWeb become the data member names in the
        ''' serialized form, because DataMember uses the property name by default.
        ''' </summary>
        <DataMember()> Public Property courses As IList(Of Integer) Implements IInstructorCourseLink.Courses

        <DataMember()> Public Property personalWeb As String

        <DataMember()> Public Property OfficeHours As String

        <DataMember()> Public Property OnLeave As String

        <DataMember()> Public Property Interests As String

        <DataMember()> Public Property Education As String

        <DataMember()> Public Property Narrative As String

        <DataMember()> Public Property GoogleScholar As String

    End Class

End Namespace
