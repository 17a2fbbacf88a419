' Reads the "directory" and "identity" connection strings from the application config through
' ConfigurationManager. Each accessor throws a plain Exception when its named entry is missing, so
' callers never receive Nothing and a misconfigured deployment fails on the first call.
Imports System.Configuration
Public MustInherit Class DB
    Public Shared Function DirectoryConnectionString() As String
        Dim connSetting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("directory")
        If connSetting Is Nothing Then
            Throw New Exception("Connection string ""directory"" must be defined in the config file")
        End If
        Return connSetting.ConnectionString
    End Function
    Public Shared Function IdentityConnectionString() As String
        Dim connSetting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("identity")
        If connSetting Is Nothing Then
            Throw New Exception("Connection string ""identity"" must be defined in the config file")
        End If
        Return connSetting.ConnectionString
    End Function
End Class
