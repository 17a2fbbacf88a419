' Data-contract types for a person's web profile, affiliations, group memberships and links.
' WebProfilePersistDTO is filled from either of two person DTO types. The two collection classes
' each bind a user ID to a read-only view over a list of member or link DTOs. Those collection
' classes carry no DataContract and expose ReadOnly fields that are set only in their
' constructors, so they stay fixed after construction.
Imports GARROLIX.Instruction

<Runtime.Serialization.DataContract()>
Public Class WebProfilePersistDTO
    ''' <summary>
    ''' An empty constructor lets callers build the object with an initializer and keep the property
    ''' defaults.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' Copies ten values one-to-one, with Interests mapped to interests. A Nothing person throws.
    ''' </summary>
    Public Sub New(ByVal person As GARROLIX.Directory.DTO.WebPersonPersistDTO)
        Me.userID = person.UserID
        Me.interests = person.Interests
        Me.personalWeb = person.personalWeb
        Me.narrative = person.Narrative
        Me.education = person.Education
        Me.officeHours = person.OfficeHours
        Me.onLeave = person.OnLeave
        Me.google_scholar = person.GoogleScholar
        Me.showEmail = person.ShowEmail
        Me.showPhoto = person.ShowPhoto
    End Sub
    ''' <summary>
    ''' The graduate variant maps Fields to interests and copies only six values. Narrative,
    ''' officeHours, onLeave and google_scholar therefore keep their empty-string defaults.
    ''' </summary>
    Public Sub New(ByVal person As GARROLIX.Directory.DTO.WebGradPersonPersistDTO)
        Me.userID = person.UserID
        Me.interests = person.Fields
        Me.personalWeb = person.personalWeb
        Me.education = person.Education
        Me.showEmail = person.ShowEmail
        Me.showPhoto = person.ShowPhoto
    End Sub

    <Runtime.Serialization.DataMember()>
    Public Property userID As Integer = -1
    <Runtime.Serialization.DataMember()>
    Public Property interests As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property personalWeb As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property narrative As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property education As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property officeHours As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property onLeave As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property google_scholar As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property showPhoto As Boolean = True
    <Runtime.Serialization.DataMember()>
    Public Property showEmail As Boolean = True
End Class
<Runtime.Serialization.DataContract()>
Public Class WebAffiliationPersistDTO
    <Runtime.Serialization.DataMember()>
    Public Property affID As Integer = -1
    <Runtime.Serialization.DataMember()>
    Public Property title As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property organization As String = ""
End Class
Public Class WebGroupMemberPersistCollection

    ''' <summary>
    ''' Reads UserID from the identity person before delegating, so a Nothing person throws before
    ''' the list is wrapped.
    ''' </summary>
    Sub New(ByVal person As GARROLIX.Identity.IIdentityPerson, ByVal membership As System.Collections.Generic.IList(Of WebGroupMemberPersistDTO))
        Me.New(person.UserID, membership)
    End Sub
    Sub New(ByVal userID As Integer, ByVal membership As System.Collections.Generic.IList(Of WebGroupMemberPersistDTO))
        ' ReadOnlyCollection wraps the caller's list without copying it, so later changes to that
        ' list show through Membership. A Nothing list throws ArgumentNullException.
        Me.Membership = New System.Collections.ObjectModel.ReadOnlyCollection(Of WebGroupMemberPersistDTO)(membership)
        Me.UserID = userID
    End Sub
    Public ReadOnly UserID As Integer = -1
    Public ReadOnly Membership As System.Collections.Generic.IReadOnlyList(Of WebGroupMemberPersistDTO)
End Class
<Runtime.Serialization.DataContract()>
Public Class WebGroupMemberPersistDTO
    <Runtime.Serialization.DataMember()>
    Public Property groupID As Integer = -1
    <Runtime.Serialization.DataMember()>
    Public Property attribute As String = ""
End Class
Public Class WebLinkPersistCollection
    Public ReadOnly Links As System.Collections.Generic.IReadOnlyList(Of WebLinkPersistDTO)
    Public ReadOnly UserID As Int32 = -1

    Sub New(ByVal person As GARROLIX.Identity.IIdentityPerson, ByVal links As System.Collections.Generic.IList(Of WebLinkPersistDTO))
        Me.New(person.UserID, links)
    End Sub
    Sub New(ByVal userID As Integer, ByVal links As System.Collections.Generic.IList(Of WebLinkPersistDTO))
        Me.UserID = userID
        ' Links uses the same wrapping as Membership: it is a read-only view over the passed list,
        ' not a snapshot.
        Me.Links = New System.Collections.ObjectModel.ReadOnlyCollection(Of WebLinkPersistDTO)(links)
    End Sub
End Class
<Runtime.Serialization.DataContract()>
Public Class WebLinkPersistDTO
    <Runtime.Serialization.DataMember()>
    Public Property linkID As Integer = -1
    <Runtime.Serialization.DataMember()>
    Public Property extra As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property linkText As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property link As String = ""
End Class
