' Holds one user's phone numbers under a user ID and exposes them read-only.
Imports GARROLIX.Identity

Public Class DirectoryPhonePersistCollection
    Public ReadOnly UserID As Integer = -1
    Public ReadOnly Numbers As IReadOnlyList(Of DirectoryPhonePersistDTO) = Nothing
    Sub New(ByVal person As IIdentityPerson, ByVal numbers As IList(Of DirectoryPhonePersistDTO))
        Me.New(person.UserID, numbers)
    End Sub
    Sub New(ByVal userID As Integer, ByVal numbers As IList(Of DirectoryPhonePersistDTO))
        Me.UserID = userID
        ' ReadOnlyCollection wraps the given list without copying it, so later edits to that list
        ' stay visible here, and a Nothing list throws ArgumentNullException.
        Me.Numbers = New System.Collections.ObjectModel.ReadOnlyCollection(Of DirectoryPhonePersistDTO)(numbers)
    End Sub
End Class
