' Upserts a person's row in WIP profiles from a WebProfilePersistDTO. Save binds each profile
' field as a parameter of a one-row SOURCE and runs one MERGE keyed on userID. An existing row is
' overwritten field by field and stamped with tmUpdate, and a missing row is inserted.
Namespace Persistence
    Friend Class WebProfileDTOPersister

#Region " Fields "

        Private dao As BELNOVIK.Core.Data.DBDao

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()
            dao = New Data.DaoDirectory()
        End Sub

#End Region

#Region " Methods "

        Public Sub Save(ByRef entity As WebProfilePersistDTO)
            ' Because the UPDATE branch writes every listed column from SOURCE, a field left empty
            ' on the DTO replaces the stored value. tmUpdate is set to the current UTC time only
            ' on update; the INSERT branch does not set it.
            Dim sql As String = "MERGE [WIP].[profiles] AS TARGET 
                USING (SELECT @userID AS userID, @interests AS interests, @personalWeb AS personalWeb, @narrative AS narrative, @education AS education, 
                    @officeHours AS officeHours, @onLeave AS onLeave, @showPhoto AS showPhoto, @showEmail AS showEmail, @google_scholar AS google_scholar) AS SOURCE 
                ON TARGET.userID = SOURCE.userID
                WHEN MATCHED THEN
                UPDATE SET TARGET.interests=SOURCE.interests, TARGET.personalWeb=SOURCE.personalWeb, TARGET.narrative=SOURCE.narrative, TARGET.education=SOURCE.education, TARGET.officeHours=SOURCE.officeHours, TARGET.showPhoto=SOURCE.showPhoto, TARGET.showEmail=SOURCE.showEmail,
                    TARGET.onLeave=SOURCE.onLeave, TARGET.google_scholar=SOURCE.google_scholar, TARGET.tmUpdate=SYSUTCDATETIME()
                WHEN NOT MATCHED BY TARGET THEN
                INSERT (userID, interests, personalWeb, narrative, education, officeHours, onLeave, google_scholar, showPhoto, showEmail) 
                    VALUES (SOURCE.userID, SOURCE.interests, SOURCE.personalWeb, SOURCE.narrative, SOURCE.education, SOURCE.officeHours, SOURCE.onLeave, SOURCE.google_scholar, SOURCE.showPhoto, SOURCE.showEmail);"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            With command.Parameters
                .Add(dao.CreateParameter("@userID", entity.userID))
                .Add(dao.CreateParameter("@interests", entity.interests, 255, False))
                .Add(dao.CreateParameter("@personalWeb", entity.personalWeb, 500, False))
                ' The narrative gets a length argument of 8000, unlike the 255 and 500 used for
                ' the shorter text fields.
                .Add(dao.CreateParameter("@narrative", entity.narrative, 8000, False))
                .Add(dao.CreateParameter("@education", entity.education, 500, False))
                .Add(dao.CreateParameter("@officeHours", entity.officeHours, 255, False))
                .Add(dao.CreateParameter("@onLeave", entity.onLeave, 255, False))
                .Add(dao.CreateParameter("@google_scholar", entity.google_scholar, 255, False))
                ' showPhoto and showEmail are passed without a length argument, like the integer
                ' userID.
                .Add(dao.CreateParameter("@showPhoto", entity.showPhoto))
                .Add(dao.CreateParameter("@showEmail", entity.showEmail))
            End With
            dao.ExecuteNonQuery(command)
        End Sub

#End Region

    End Class
End Namespace
