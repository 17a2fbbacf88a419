' Groups a user's web affiliation records under their user ID, and both fields are fixed at
' construction. The person overload reads only person.UserID, and the list is wrapped rather than
' copied.
Imports System.Collections.ObjectModel
Imports GARROLIX.Identity

Public Class WebAffiliationPersistCollection
    Public ReadOnly UserID As Integer = -1
    Public ReadOnly Affiliations As IReadOnlyList(Of WebAffiliationPersistDTO)
    Sub New(ByVal person As IIdentityPerson, ByVal affiliations As IList(Of WebAffiliationPersistDTO))
        Me.New(person.UserID, affiliations)
    End Sub
    Sub New(ByVal userID As Integer, ByVal affiliations As IList(Of WebAffiliationPersistDTO))
        Me.UserID = userID
        Me.Affiliations = New ReadOnlyCollection(Of WebAffiliationPersistDTO)(affiliations)
    End Sub
End Class
