' Data-contract object holding a person's profile for serialization and saving: names, contact
' flags, affiliations, links and course IDs. Only members marked DataMember are part of the
' contract, so UserID is never serialized. The names and Username implement the identity-person
' interface and courses implements the instructor-course link, so the object can be passed
' wherever either is expected.
Imports GARROLIX.Identity
Imports GARROLIX.Instruction
Imports System.Runtime.Serialization



Namespace DTO
<DataContract>
Public Class WebPersonPersistDTO
    Implements IInstructorCourseLink
    Implements IIdentityPerson

    ''' <summary>
    ''' Fills the three lists after their Nothing initializers have run, so a newly built object has
    ''' empty, non-null collections. Deserialization skips constructors, so an incoming object may
    ''' still hold Nothing.
    ''' </summary>
    Sub New()
        Affiliations = New List(Of WebAffiliationPersistDTO)
        WebLinks = New List(Of WebLinkPersistDTO)
        courses = New List(Of Integer)
    End Sub

    Public Property UserID As Integer = -1
    <DataMember> Public Property PhotoID As Integer? = Nothing
    <DataMember> Public Property IsEnabled As Boolean = True
    <DataMember> Public Property ShowPhoto As Boolean = True
    <DataMember> Public Property ShowEmail As Boolean = True

    <DataMember> Public Property LastName As String = "" Implements IIdentityPerson.LastName
    <DataMember> Public Property FirstName As String = "" Implements IIdentityPerson.FirstName
    <DataMember> Public Property MiddleName As String = "" Implements IIdentityPerson.MiddleName
    <DataMember> Public Property DisplayName As String = "" Implements IIdentityPerson.DisplayName
    ''' <summary>
    ''' Serialized under the name sAMAccountName rather than Username.
    ''' </summary>
    <DataMember(Name:="sAMAccountName")> Public Property Username As String = "" Implements IIdentityPerson.Username
    <DataMember> Public Property Email As String = ""

    <DataMember> Public Property Affiliations As IList(Of WebAffiliationPersistDTO) = Nothing
    <DataMember> Public Property WebLinks As IList(Of WebLinkPersistDTO) = Nothing


    ''' <summary>
    ''' Serialized as CourseIDs.
    ''' </summary>
    <DataMember(Name:="CourseIDs")> Public Property courses As IList(Of Integer) Implements IInstructorCourseLink.courses
    <DataMember> Public Property personalWeb As String = ""
    <DataMember> Public Property OfficeHours As String = ""
    <DataMember> Public Property OnLeave As String = ""
    <DataMember> Public Property Interests As String = ""
    <DataMember> Public Property Education As String = ""
    <DataMember> Public Property Narrative As String = ""
    <DataMember> Public Property GoogleScholar As String = ""

End Class


End Namespace
