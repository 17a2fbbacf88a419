Imports GARROLIX.Directory
Imports BELNOVIK.Core.Data

Namespace Global.GARROLIX.Identity.Data
    Public Class DaoIdentity
        Inherits SqlDao

        Public Sub New()
            ' Connects to the identity store rather than the directory store, although the string
            ' is read from GARROLIX.Directory.DB.
            MyBase.New(New System.Data.SqlClient.SqlConnection(GARROLIX.Directory.DB.IdentityConnectionString))
        End Sub

    End Class
End Namespace
