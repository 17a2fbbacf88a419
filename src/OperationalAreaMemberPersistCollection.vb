' Holds a user's operational-area membership records alongside their user ID. Either constructor
' sets both values once, and they are exposed only through read-only properties.
Imports System.Collections.ObjectModel
Imports GARROLIX.Identity

Public Class OperationalAreaMemberPersistCollection
    Private _Membership As IReadOnlyList(Of OperationalAreaMemberPersistDTO) = Nothing
    Private _UserID As Integer = -1
    Sub New(ByVal person As IIdentityPerson, ByVal members As IList(Of OperationalAreaMemberPersistDTO))
        Me.New(person.UserID, members)
    End Sub
    Sub New(ByVal userID As Integer, ByVal members As IList(Of OperationalAreaMemberPersistDTO))
        Me._UserID = userID
        ' The list is wrapped, not copied, so whoever holds the original list can still change
        ' what Membership shows, and a Nothing list throws ArgumentNullException.
        Me._Membership = New ReadOnlyCollection(Of OperationalAreaMemberPersistDTO)(members)
    End Sub
    Public ReadOnly Property Membership As IReadOnlyList(Of OperationalAreaMemberPersistDTO)
        Get
            Return Me._Membership
        End Get
    End Property
    Public ReadOnly Property UserID As Integer
        Get
            Return Me._UserID
        End Get
    End Property
End Class
