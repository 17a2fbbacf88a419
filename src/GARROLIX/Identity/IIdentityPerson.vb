Imports GARROLIX.Directory
Namespace Global.GARROLIX.Identity
    ''' <summary>
    ''' Shared by IdentityPerson and WebPersonPersistDTO, so either can be handled by account name
    ''' alone.
    ''' </summary>
    Public Interface IIdentityPerson
        Property Username() As String
    End Interface
End Namespace
