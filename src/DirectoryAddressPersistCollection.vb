Imports System.Collections.ObjectModel
Imports GARROLIX.Directory.DTO
Imports GARROLIX.Identity

''' <summary>
''' Structure for containing the updated person address information
''' </summary>
Public Class DirectoryAddressPersistCollection

    ''' <summary>
    ''' Both fields are ReadOnly, so once the constructor runs, neither the user nor the list
    ''' reference can be replaced.
    ''' </summary>
    Public ReadOnly UserID As Integer = -1

    Public ReadOnly Addresses As IReadOnlyList(Of DirectoryAddressPersistDTO) = Nothing

    ''' <summary>
    ''' This overload takes the ID from the person, and then shares the other constructor's logic.
    ''' </summary>
    Public Sub New(person As IIdentityPerson, addresses As IList(Of DirectoryAddressPersistDTO))
        Me.New(person.UserID, addresses)
    End Sub

    Public Sub New(userID As Integer, addresses As IList(Of DirectoryAddressPersistDTO))
        Me.UserID = userID
        ' ReadOnlyCollection wraps the list without copying it, so later changes to the caller's
        ' list stay visible here. A Nothing list throws ArgumentNullException.
        Me.Addresses = New ReadOnlyCollection(Of DirectoryAddressPersistDTO)(addresses)
    End Sub

End Class
