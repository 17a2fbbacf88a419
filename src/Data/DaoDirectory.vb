' Data access object bound to a new SQL connection built from the directory connection string.
Imports BELNOVIK.Core.Data

Namespace Data
    Class DaoDirectory
        Inherits SqlDao

        Public Sub New()
            MyBase.New(New System.Data.SqlClient.SqlConnection(DB.DirectoryConnectionString))
        End Sub

    End Class
End Namespace
