Imports GARROLIX.Directory.Data
Imports GARROLIX.Directory.Persistence

Namespace Services
''' <summary>
''' Passes the userID to WIPPersister.Create.
''' </summary>
Public Class WIPService
    Private dao As New DaoDirectory()
    ''' <summary>
    ''' One persister is built per service instance and reused by every Create call.
    ''' </summary>
    Private ReadOnly Persister As WIPPersister = New WIPPersister()

    Public Sub Create(userID As Integer)
        ' The userID is passed on unchanged, with no range check here.
        Persister.Create(userID)
    End Sub
End Class
End Namespace
