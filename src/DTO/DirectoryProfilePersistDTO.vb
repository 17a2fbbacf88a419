' Holds the profile subset of a directory person, namely SSN, photo ID, spouse, fax number, title
' and web group, either blank or copied from a DirectoryPersonPersistDTO.
Imports System.Runtime.Serialization

Namespace DTO
<DataContract()> _
Public Class DirectoryProfilePersistDTO

    Public Sub New()
        userID = -1
        drabezoEduSSN = ""
        photoID = Nothing
        spouse = ""
        faxNumber = ""
        title = ""
        web_groupID = Nothing
    End Sub

    ''' <summary>
    ''' Resets every field first, so a Nothing person yields the same values as the parameterless
    ''' constructor: userID -1, empty strings, and Nothing for the two nullable IDs.
    ''' </summary>
    Public Sub New(ByVal person As DirectoryPersonPersistDTO)
        userID = -1
        drabezoEduSSN = ""
        photoID = Nothing
        spouse = ""
        faxNumber = ""
        title = ""
        web_groupID = Nothing

        If (person IsNot Nothing) Then
            userID = person.UserID
            drabezoEduSSN = person.drabezoEduSSN
            photoID = person.PhotoID
            spouse = person.spouse
            faxNumber = person.faxNumber
            ' Names differ between the classes: Title maps to title and WebGroupID to web_groupID.
            title = person.Title
            web_groupID = person.WebGroupID
        End If
    End Sub

#Region "Properties"

    <DataMember()> _
    Public Property userID() As Integer

    <DataMember()> _
    Public Property drabezoEduSSN() As String

    <DataMember()> _
    Public Property photoID() As Nullable(Of Integer)

    <DataMember()> _
    Public Property spouse() As String

    <DataMember()> _
    Public Property faxNumber() As String

    <DataMember()> _
    Public Property title() As String

    <DataMember()> _
    Public Property web_groupID() As Nullable(Of Integer)


#End Region

End Class
End Namespace
