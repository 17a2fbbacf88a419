' Serializable, reduced view of a directory person for kiosk display, holding names, contact flags
' and a single office phone and address rather than the lists the full person record carries.
' Every string starts as an empty string, so callers can read them without null checks.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class DirectoryPersonKiosk
    Public Sub New()
        Me.UserID = -1
        ' Nothing on a Nullable leaves it with no value, which differs from the -1 placeholder
        ' used for UserID.
        Me.PhotoID = Nothing
        Me.ShowPhoto = True
        Me.ShowEmail = True
        Me.LastName = ""
        Me.FirstName = ""
        Me.MiddleName = ""
        Me.DisplayName = ""
        Me.sAMAccountName = ""
        Me.Email = ""
        Me.OfficePhone = ""
        ' The address starts as Nothing, unlike the strings, so readers must check it before use.
        Me.OfficeAddress = Nothing
    End Sub

    <DataMember()>
    Public Property UserID As Integer

    ''' <summary>
    ''' The person's photo id, null if no photo, also an indicator to show the photo (no show photo required)
    ''' </summary>
    <DataMember()>
    Public Property PhotoID As Nullable(Of Integer)

    <DataMember()>
    Public Property ShowPhoto As Boolean
    <DataMember()>
    Public Property ShowEmail As Boolean
    <DataMember()>
    Public Property LastName As String
    <DataMember()>
    Public Property FirstName As String
    <DataMember()>
    Public Property MiddleName As String
    <DataMember()>
    Public Property DisplayName As String
    <DataMember()>
    Public Property sAMAccountName As String
    <DataMember()>
    Public Property Email As String
    <DataMember()>
    Public Property OfficePhone As String
    <DataMember()>
    Public Property OfficeAddress As DirectoryAddress
End Class
