' Defines two data-contract shapes of a graduate person record. WebGradPersonPersistDTO carries
' the editable fields and satisfies IIdentityPerson through UserID and Username. WebGradPerson is
' a read shape that adds a degree description, a degree sort index and a web group.
' WebGradProfilePersistDTO copies its job-market fields from the persist shape, and any field left
' unset keeps the default given here.
Imports System.Runtime.Serialization
Imports GARROLIX.Identity

Namespace DTO
    <DataContract()>
    Public Class WebGradPersonPersistDTO
        Implements IIdentityPerson
        ''' <summary>
        ''' UserID has no DataMember attribute, so the data contract serializer leaves it out, and a
        ''' deserialized instance keeps -1 until code sets it.
        ''' </summary>
        Public Property UserID As Integer = -1 Implements IIdentityPerson.UserID
        <DataMember()>
        Public Property PhotoID As Integer? = Nothing
        <DataMember()>
        Public Property IsEnabled As Boolean = True
        <DataMember()>
        Public Property ShowPhoto As Boolean = True
        <DataMember()>
        Public Property ShowEmail As Boolean = True
        <DataMember()>
        Public Property LastName As String = ""
        <DataMember()>
        Public Property FirstName As String = ""
        <DataMember()>
        Public Property MiddleName As String = ""
        <DataMember()>
        Public Property DisplayName As String = ""
        <DataMember()>
        Public Property Username As String = "" Implements IIdentityPerson.Username
        <DataMember()>
        Public Property Email As String = ""
        <DataMember()>
        Public Property personalWeb As String = ""
        <DataMember()>
        Public Property Fields As String = ""
        <DataMember()>
        Public Property Education As String = ""
        'lists data from web_grad_profile for profile display
        <DataMember()>
        Public Property ListOnJobMarketSite As Boolean = False
        ''' <summary>
        ''' JobMarketApproval starts at 1 here, while WebGradPerson's starts at 0 and
        ''' WebGradProfilePersistDTO's at -1, so a default-built persist DTO carries 1 into a
        ''' profile copy.
        ''' </summary>
        <DataMember()>
        Public Property JobMarketApproval As Short = 1
        <DataMember()>
        Public Property DegreeID As Short = 1
        <DataMember()>
        Public Property Advisors As String = ""
        <DataMember()>
        Public Property JobMarketPaperTitle As String = ""
        <DataMember()>
        Public Property JobMarketPaperLink As String = ""
    End Class
End Namespace

Namespace DTO
    <DataContract()>
    Public Class WebGradPerson
        <DataMember()>
        Public Property UserID As Integer = -1
        <DataMember()>
        Public Property PhotoID As Nullable(Of Integer) = Nothing
        <DataMember()>
        Public Property IsEnabled As Boolean = True
        <DataMember()>
        Public Property ShowPhoto As Boolean = True
        <DataMember()>
        Public Property ShowEmail As Boolean = True
        <DataMember()>
        Public Property LastName As String = ""
        <DataMember()>
        Public Property FirstName As String = ""
        <DataMember()>
        Public Property MiddleName As String = ""
        <DataMember()>
        Public Property DisplayName As String = ""
        <DataMember()>
        Public Property sAMAccountName As String = ""
        <DataMember()>
        Public Property Email As String = ""
        <DataMember()>
        Public Property personalWeb As String = ""
        <DataMember()>
        Public Property Fields As String = ""
        <DataMember()>
        Public Property Education As String = ""
        'lists data from web_grad_profile for profile display
        <DataMember()>
        Public Property ListOnJobMarketSite As Boolean = False
        ''' <summary>
        ''' DegreeDescription and DegreeSortIndex travel beside DegreeID only on this read shape,
        ''' while the persist shape sends DegreeID alone.
        ''' </summary>
        <DataMember()>
        Public Property DegreeID As Short = 1
        <DataMember()>
        Public Property DegreeDescription As String = ""
        <DataMember()>
        Public Property DegreeSortIndex As Short = -1
        <DataMember()>
        Public Property Advisors As String = ""
        <DataMember()>
        Public Property JobMarketPaperTitle As String = ""
        <DataMember()>
        Public Property JobMarketPaperLink As String = ""
        ''' <summary>
        ''' With no initializer, this is 0 until filled.
        ''' </summary>
        <DataMember()>
        Public Property JobMarketApproval As Short
        <DataMember()>
        Public Property WebGroup As String = ""
    End Class
End Namespace
