' Ensures that a WIP profiles row exists for a user. Create runs a MERGE that inserts only the
' userID when no row matches and leaves an existing row untouched, so repeated calls for the same
' user still leave a single row.
Namespace Persistence
    Public Class WIPPersister

#Region " Fields "

        Private dao As Data.DaoDirectory

#End Region

#Region " Constructors "

        Public Sub New()
            dao = New Data.DaoDirectory
        End Sub

#End Region

#Region " Methods: Public "

        Public Sub Create(ByVal userID As Integer)
            Dim sql As String = "MERGE [WIP].[profiles] AS [TARGET] 
                USING (SELECT @userID AS userID) AS [SOURCE]
                ON [TARGET].userID = [SOURCE].userID
                WHEN NOT MATCHED THEN INSERT (userID) VALUES (@userID);"

            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            command.Parameters.Add(dao.CreateParameter("@userID", userID))
            dao.ExecuteNonQuery(command)
        End Sub

#End Region

    End Class
End Namespace
