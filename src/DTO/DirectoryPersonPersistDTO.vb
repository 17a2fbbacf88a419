' Carries a full directory person record for serialization: names, login, email, phone and address
' lists, operational area memberships, a list of Int16 Media values and institutional identifiers.
' Through IIdentityPerson, code that needs only identity sees just UserID and Username.
Imports System.Runtime.Serialization

Imports GARROLIX.Identity

Namespace DTO
''' <summary>
''' UserID and Username are bound to IIdentityPerson.
''' </summary>
<DataContract()> _
Public Class DirectoryPersonPersistDTO
    Implements IIdentityPerson

    ''' <summary>
    ''' Sets each collection to an empty list so callers can add items at once; these lists, like
    ''' the property initializers, are not set when a serializer bypasses the constructor.
    ''' </summary>
    Public Sub New()

        Addresses = New List(Of DirectoryAddressPersistDTO)
        PhoneNumbers = New List(Of DirectoryPhonePersistDTO)
        OperationalAreas = New List(Of OperationalAreaMemberPersistDTO)

        Media = New List(Of Int16)
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Starts at -1; the profile and campus DTO constructors copy this value as is, so a person
    ''' whose UserID was never set yields -1 there too.
    ''' </summary>
    <DataMember()> _
    Public Property UserID() As Integer = -1 Implements IIdentityPerson.UserID

    ''' <summary>
    ''' Nothing unless set; the profile DTO copies it into photoID, keeping Nothing.
    ''' </summary>
    <DataMember()> _
    Public Property PhotoID() As Nullable(Of Integer)

    <DataMember()> _
    Public Property IsEnabled() As Boolean = True

    <DataMember()> _
    Public Property LastName() As String = ""

    <DataMember()> _
    Public Property FirstName() As String = ""

    <DataMember()> _
    Public Property MiddleName() As String = ""

    <DataMember()> _
    Public Property DisplayName() As String = ""

    <DataMember()> _
    Public Property Username() As String = "" Implements IIdentityPerson.Username

    <DataMember()> _
    Public Property Email() As String = ""

    <DataMember()> _
    Public Property PhoneNumbers() As IList(Of DirectoryPhonePersistDTO)

    <DataMember()> _
    Public Property Addresses() As IList(Of DirectoryAddressPersistDTO)

    <DataMember()> _
    Public Property WebGroupID() As Nullable(Of Integer)

    <DataMember()> _
    Public Property OperationalAreas() As IList(Of OperationalAreaMemberPersistDTO)

    <DataMember()> _
    Public Property Media() As IList(Of Int16)

    ''' <summary>
    ''' drabezoEduSSN, spouse, faxNumber, Title, PhotoID and WebGroupID are copied by
    ''' DirectoryProfilePersistDTO, and the other drabezoEdu fields by DirectoryCampusPersistDTO.
    ''' </summary>
    <DataMember()> _
    Public Property drabezoEduSSN() As String = ""

    <DataMember()> _
    Public Property drabezoEduPVI() As String = ""

    <DataMember()> _
    Public Property drabezoEduHRSEmplid() As String = ""

    <DataMember()> _
    Public Property drabezoEduISISEmplid() As String = ""

    <DataMember()> _
    Public Property spouse() As String = ""

    <DataMember()> _
    Public Property faxNumber() As String = ""

    <DataMember()> _
    Public Property Title() As String = ""

#End Region

End Class
End Namespace
