Imports GARROLIX.Directory
Namespace Global.GARROLIX.Identity
    ''' <summary>
    ''' Shared by IdentityPerson and the persist DTOs, so any of them can be handled by its user id
    ''' and account name alone.
    ''' </summary>
    Public Interface IIdentityPerson
        Property UserID() As Integer
        Property Username() As String
    End Interface
End Namespace
