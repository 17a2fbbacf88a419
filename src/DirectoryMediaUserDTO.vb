' Pairs a directory user's ID with their media ID list, both taken from a
' DirectoryPersonPersistDTO for serialization.
Imports System.Runtime.Serialization

<DataContract()>
Public Class DirectoryMediaUserDTO
    'media ids for a given person
    <DataMember()>
    Public Property media As IList(Of Int16) = Nothing
    <DataMember()>
    Public Property userID As Integer = -1

    Public Sub New(ByVal user As DTO.DirectoryPersonPersistDTO)
        media = user.Media
        userID = user.UserID
    End Sub
End Class
