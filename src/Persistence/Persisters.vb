' Saves directory, WIP and department-admin records for one user through DaoDirectory instances,
' one owned by each persister. Collection persisters turn a list into a parameterized VALUES table
' and run a single MERGE. That MERGE inserts new rows, updates matched ones and deletes the user's
' rows missing from the list, so each Save replaces the user's whole set in one statement.
' Single-record persisters run a MERGE keyed on userID as an upsert. The CV and address-type
' persisters use plain INSERT, UPDATE and DELETE instead, and the address-type persister chooses
' between insert and update from IsTransient.
Imports BELNOVIK.Core.Data
Imports GARROLIX.Directory.DTO
Namespace Persistence

    ''' <summary>
    ''' Holds only its DAO and declares no save or delete operations.
    ''' </summary>
    Friend Class DirectoryMediaDTOPersister
        Private dao As DBDao = New Data.DaoDirectory()

    End Class 'end of class

    ''' <summary>
    ''' Replaces the set of media linked to one user, so that afterwards [Directory].[media_users]
    ''' holds exactly the user/media pairs in entity.media.
    ''' </summary>
    Friend Class DirectoryMediaUserPersister
        Private dao As DBDao = New Data.DaoDirectory()

#Region "Save"
        Public Sub Save(ByRef entity As DirectoryMediaUserDTO)
            ' The command starts with empty text because parameters are added while the source
            ' query is being built; CommandText is assigned only once the full MERGE string is
            ' known.
            Dim command As IDbCommand = dao.GetDbCommand("")

            Dim sqlSource As String = String.Empty
            ' For two media items the loop yields (@userID, @mediaID0),(@userID, @mediaID1), and
            ' every row shares the single @userID parameter that is added after the branch.
            If entity.media.Count > 0 Then
                sqlSource = "SELECT * FROM (VALUES"
                Dim valueString As String = ""
                With command.Parameters
                    For i As Integer = 0 To entity.media.Count - 1
                        If valueString <> "" Then valueString &= ","

                        ' Placeholder and parameter names share the index i, so each VALUES row
                        ' binds its own media ID.
                        valueString &= String.Format("(@userID, @mediaID{0})", i)
                        .Add(dao.CreateParameter(String.Format("@mediaID{0}", i), entity.media(i)))
                    Next
                    valueString &= ") AS supl_values(userID, mediaID)"
                End With
                sqlSource &= valueString
            Else
                ' With no media, the MERGE still needs a source exposing userID and mediaID; this
                ' query returns zero rows of the target's own shape, so the MERGE deletes every
                ' row belonging to this user.
                sqlSource = "SELECT userID, mediaID FROM [Directory].[media_users] WHERE 1=0"
            End If
            ' @userID is added in both branches because both the VALUES rows and the DELETE filter
            ' refer to it.
            command.Parameters.Add(dao.CreateParameter("@userID", entity.userID))
            ' Rows match on the full userID and mediaID pair, so there is no update branch:
            ' missing pairs are inserted, and the DELETE is limited to this user so other users'
            ' links are kept.
            Dim sql As String = "MERGE [Directory].[media_users] AS TARGET 
                USING (" & sqlSource & ") AS SOURCE 
                ON TARGET.userID=SOURCE.userID AND TARGET.mediaID=SOURCE.mediaID
                WHEN NOT MATCHED BY TARGET THEN
                INSERT (mediaID, userID) VALUES (SOURCE.mediaID, SOURCE.userID)
                WHEN NOT MATCHED BY SOURCE AND TARGET.userID=@userID THEN
                DELETE;"
            command.CommandText = sql
            dao.ExecuteNonQuery(command)
        End Sub
#End Region
    End Class 'end of class


    ''' <summary>
    ''' Replaces one user's operational-area memberships in [DeptAdmin].[opAreaMembers] and keeps
    ''' responsibilities current for areas already stored.
    ''' </summary>
    Friend Class OperationalAreaMemberDTOPersister
        Private dao As DBDao = New Data.DaoDirectory()

        Public Sub Save(ByRef coll As OperationalAreaMemberPersistCollection)
            Dim command As IDbCommand = dao.GetDbCommand("")

            Dim sqlSource As String = String.Empty
            ' Each membership adds two parameters; with three items the names run from @opAreaID0
            ' to @opAreaID2 and from @responsibilities0 to @responsibilities2.
            If coll.Membership.Count > 0 Then
                sqlSource = "SELECT * FROM (VALUES"
                Dim valueString As String = ""
                With command.Parameters
                    For i As Integer = 0 To coll.Membership.Count - 1
                        If valueString <> "" Then valueString &= ","

                        valueString &= String.Format("(@userID, @opAreaID{0}, @responsibilities{0})", i)
                        ' responsibilities is bound with an explicit length of 255.
                        .Add(dao.CreateParameter(String.Format("@responsibilities{0}", i), coll.Membership(i).responsibilities, 255, False))
                        .Add(dao.CreateParameter(String.Format("@opAreaID{0}", i), coll.Membership(i).opAreaID))
                    Next
                    valueString &= ") AS supl_values(userID, opAreaID, responsibilities)"
                End With
                sqlSource &= valueString
            Else
                ' A zero-row source with the same columns, so an empty Membership removes all of
                ' this user's areas.
                sqlSource = "SELECT userID, opAreaID, responsibilities FROM [DeptAdmin].[opAreaMembers] WHERE 1=0"
            End If
            command.Parameters.Add(dao.CreateParameter("@userID", coll.UserID))
            ' Matching on userID and opAreaID updates responsibilities in place. If an opAreaID
            ' appears twice in Membership and matches a stored row, SQL Server's MERGE raises an
            ' error, because a target row may be updated only once.
            Dim sql As String = "MERGE [DeptAdmin].[opAreaMembers] AS TARGET 
                USING (" & sqlSource & ") AS SOURCE 
                ON TARGET.userID = SOURCE.userID AND TARGET.opAreaID = SOURCE.opAreaID
                WHEN MATCHED THEN
                UPDATE SET TARGET.responsibilities = SOURCE.responsibilities
                WHEN NOT MATCHED BY TARGET THEN
                INSERT (userID, opAreaID, responsibilities) VALUES (SOURCE.userID, SOURCE.opAreaID, SOURCE.responsibilities)
                WHEN NOT MATCHED BY SOURCE AND TARGET.userID=@userID THEN
                DELETE;"
            command.CommandText = sql
            dao.ExecuteNonQuery(command)
        End Sub
    End Class 'end of class

    ''' <summary>
    ''' Upserts one user's graduate profile row in [WIP].[grad_profiles].
    ''' </summary>
    Friend Class WebGradProfileDTOPersister
        Private dao As DBDao = New Data.DaoDirectory()

#Region "Save"
        Public Sub Save(ByRef entity As WebGradProfilePersistDTO)
            ' The source is a single derived row built from the parameters. A matched row is
            ' updated and tmUpdate is set to the UTC time, while an insert leaves tmUpdate out of
            ' its column list.
            Dim sql As String = "MERGE [WIP].[grad_profiles] AS TARGET 
                USING (SELECT @userID AS userID, @list_jobmarket AS list_jobmarket, @degreeID AS degreeID, @advisors AS advisors, @jobmarket_paper_title AS jobmarket_paper_title, 
                    @jobmarket_paper_link AS jobmarket_paper_link, @jobmarket_approval AS jobmarket_approval) AS SOURCE 
                ON TARGET.userID = SOURCE.userID
                WHEN MATCHED THEN
                UPDATE SET TARGET.list_jobmarket=SOURCE.list_jobmarket, TARGET.degreeID=SOURCE.degreeID, TARGET.advisors=SOURCE.advisors, TARGET.jobmarket_paper_title=SOURCE.jobmarket_paper_title, 
                    TARGET.jobmarket_paper_link=SOURCE.jobmarket_paper_link, TARGET.jobmarket_approval=SOURCE.jobmarket_approval, TARGET.tmUpdate=SYSUTCDATETIME()
                WHEN NOT MATCHED BY TARGET THEN
                INSERT (userID, list_jobmarket, degreeID, advisors, jobmarket_paper_title, jobmarket_paper_link, jobmarket_approval) 
                    VALUES (SOURCE.userID, SOURCE.list_jobmarket, SOURCE.degreeID, SOURCE.advisors, SOURCE.jobmarket_paper_title, SOURCE.jobmarket_paper_link, SOURCE.jobmarket_approval);"

            Dim command As IDbCommand = dao.GetDbCommand(sql)
            With command.Parameters
                .Add(dao.CreateParameter("@userID", entity.userID))
                .Add(dao.CreateParameter("@list_jobmarket", entity.list_jobmarket))
                .Add(dao.CreateParameter("@degreeID", entity.degreeID))
                ' Text fields carry explicit lengths: 1000 for advisors, 255 for the title and 500
                ' for the link.
                .Add(dao.CreateParameter("@advisors", entity.advisors, 1000, False))
                .Add(dao.CreateParameter("@jobmarket_paper_title", entity.jobmarket_paper_title, 255, False))
                .Add(dao.CreateParameter("@jobmarket_paper_link", entity.jobmarket_paper_link, 500, False))
                .Add(dao.CreateParameter("@jobmarket_approval", entity.jobmarket_approval))
            End With
            dao.ExecuteNonQuery(command)
        End Sub
#End Region
    End Class 'end of class

    ''' <summary>
    ''' Replaces one user's affiliations in [WIP].[affiliations] and rewrites their order from list
    ''' position.
    ''' </summary>
    Friend Class WebAffiliationDTOPersister
        Private dao As DBDao = New Data.DaoDirectory()

#Region "Save"
        Public Sub Save(ByRef coll As WebAffiliationPersistCollection)
            Dim command As IDbCommand = dao.GetDbCommand("")

            Dim sqlSource As String = String.Empty
            If coll.Affiliations.Count > 0 Then
                sqlSource = "SELECT * FROM (VALUES"
                Dim valueString As String = ""
                With command.Parameters
                    For i As Integer = 0 To coll.Affiliations.Count - 1
                        If valueString <> "" Then valueString &= ","

                        ' Each affiliation row binds four indexed parameters plus the shared
                        ' @userID.
                        valueString &= String.Format("(@userID, @affID{0}, @title{0}, @org{0}, @sort{0})", i)
                        .Add(dao.CreateParameter(String.Format("@affID{0}", i), coll.Affiliations(i).affID))
                        .Add(dao.CreateParameter(String.Format("@title{0}", i), coll.Affiliations(i).title, 255, False))
                        .Add(dao.CreateParameter(String.Format("@org{0}", i), coll.Affiliations(i).organization, 255, False))
                        ' sortIndex comes from list position, not from the DTO: items 0, 1 and 2
                        ' get 10, 20 and 30, which leaves gaps between neighbours.
                        .Add(dao.CreateParameter(String.Format("@sort{0}", i), (i + 1) * 10))
                    Next
                    valueString &= ") AS supl_values(userID, affID, title, organization, sortIndex)"
                End With
                sqlSource &= valueString
            Else
                sqlSource = "SELECT userID, affID, title, organization, sortIndex FROM [WIP].[affiliations] WHERE 1=0"
            End If
            command.Parameters.Add(dao.CreateParameter("@userID", coll.UserID))
            ' Rows match on affID alone, and the insert leaves affID out, so an item whose affID
            ' is not in the table becomes a new row. The DELETE is restricted to @userID, so only
            ' this user's unlisted affiliations are removed.
            Dim sql As String = "MERGE [WIP].[affiliations] AS TARGET 
                USING (" & sqlSource & ") AS SOURCE 
                ON TARGET.affID = SOURCE.affID
                WHEN MATCHED THEN
                UPDATE SET TARGET.title = SOURCE.title, TARGET.organization=SOURCE.organization, TARGET.sortIndex = SOURCE.sortIndex
                WHEN NOT MATCHED BY TARGET THEN
                INSERT (userID, title, organization, sortIndex) VALUES (SOURCE.userID, SOURCE.title, SOURCE.organization, SOURCE.sortIndex)
                WHEN NOT MATCHED BY SOURCE AND TARGET.userID=@userID THEN
                DELETE;"
            command.CommandText = sql
            ' ExecuteScalar runs the MERGE, and its return value is not used.
            dao.ExecuteScalar(command)
        End Sub
#End Region
    End Class 'end of class

    ''' <summary>
    ''' Replaces one user's phone numbers in [Directory].[phoneNumbers], keyed by phoneNumberID.
    ''' </summary>
    Friend Class DirectoryPhoneDTOPersister
        Private dao As DBDao = New Data.DaoDirectory()

        Public Sub Save(ByRef coll As DirectoryPhonePersistCollection)
            Dim command As IDbCommand = dao.GetDbCommand("")

            Dim sqlSource As String = String.Empty
            If coll.Numbers.Count > 0 Then
                sqlSource = "SELECT * FROM (VALUES"
                Dim valueString As String = ""
                With command.Parameters
                    For i As Integer = 0 To coll.Numbers.Count - 1
                        If valueString <> "" Then valueString &= ","

                        ' Each number contributes four parameters plus the shared @userID, so two
                        ' numbers need nine parameters in total.
                        valueString &= String.Format("(@userID, @phoneNumberID{0}, @phoneNumberTypeID{0}, @number{0}, @sortIndex{0})", i)
                        .Add(dao.CreateParameter(String.Format("@phoneNumberID{0}", i), coll.Numbers(i).phoneNumberID))
                        .Add(dao.CreateParameter(String.Format("@phoneNumberTypeID{0}", i), coll.Numbers(i).phoneNumberTypeID))
                        .Add(dao.CreateParameter(String.Format("@number{0}", i), coll.Numbers(i).number, 50, False))
                        .Add(dao.CreateParameter(String.Format("@sortIndex{0}", i), (i + 1) * 10))
                    Next
                    valueString &= ") AS supl_values(userID, phoneNumberID, phoneNumberTypeID, number, sortIndex)"
                End With
                sqlSource &= valueString
            Else
                ' An empty Numbers list uses a zero-row source, so all of this user's phone rows
                ' are deleted.
                sqlSource = "SELECT userID, phoneNumberID, phoneNumberTypeID, number, sortIndex FROM [Directory].[phoneNumbers] WHERE 1=0"
            End If
            command.Parameters.Add(dao.CreateParameter("@userID", coll.UserID))
            ' Matched numbers get their type, number, sortIndex and a UTC tmUpdate rewritten.
            ' Unmatched numbers are inserted without phoneNumberID, and the user-filtered DELETE
            ' removes this user's numbers that are no longer listed.
            Dim sql As String = "MERGE [Directory].[phoneNumbers] AS TARGET 
                USING (" & sqlSource & ") AS SOURCE 
                ON TARGET.phoneNumberID = SOURCE.phoneNumberID
                WHEN MATCHED THEN
                UPDATE SET TARGET.phoneNumberTypeID=SOURCE.phoneNumberTypeID, TARGET.number=SOURCE.number, TARGET.sortIndex=SOURCE.sortIndex, TARGET.tmUpdate=SYSUTCDATETIME() 
                WHEN NOT MATCHED BY TARGET THEN
                INSERT (userID, phoneNumberTypeID, number, sortIndex) VALUES (SOURCE.userID, SOURCE.phoneNumberTypeID, SOURCE.number, SOURCE.sortIndex)
                WHEN NOT MATCHED BY SOURCE AND TARGET.userID=@userID THEN
                DELETE;"
            command.CommandText = sql
            dao.ExecuteNonQuery(command)
        End Sub
    End Class 'end of class

    ''' <summary>
    ''' Stores or clears a user's CV bytes in the cv column of [WIP].[profiles]; it also creates a
    ''' WIPPersister alongside its DAO.
    ''' </summary>
    Public Class WebCVDTOPersister

        Private dao As New Data.DaoDirectory
        Private m_wip_persister As New WIPPersister

        Public Sub Save(ByRef entity As FileUploadDTO)
            ' Update issues only an UPDATE, which affects no row unless [WIP].[profiles] already
            ' holds one for entity.UniqueID; the WIP persister's Create is called first with that
            ' same ID.
            m_wip_persister.Create(entity.UniqueID)
            Update(entity)
        End Sub

#Region "Update"
        Private Sub Update(ByRef entity As FileUploadDTO)
            Dim sql As String
            ' Writes the CV together with a UTC tmUpdate, using entity.UniqueID as the userID key.
            sql = "UPDATE [WIP].[profiles] SET cv=@cv, tmUpdate=SYSUTCDATETIME() WHERE userID=@userID;"
            Dim command As IDbCommand = dao.GetDbCommand(sql)
            With command.Parameters
                .Add(dao.CreateParameter("@userID", entity.UniqueID))
                .Add(dao.CreateParameter("@cv", entity.Data))
            End With
            dao.ExecuteNonQuery(command)
        End Sub
#End Region

#Region "Delete"
        ''' <summary>
        ''' Delegates to the ID overload with the entity's UniqueID.
        ''' </summary>
        Public Sub Delete(ByVal entity As FileUploadDTO)
            Delete(entity.UniqueID)
        End Sub

        Public Sub Delete(ByVal uniqueID As Int32)
            Dim sql As String
            ' Clears the CV by setting cv to NULL; the profile row stays, and unlike Update,
            ' tmUpdate is left unchanged.
            sql = "UPDATE WIP.profiles SET cv=@cv WHERE userID=@userID;"
            Dim command As IDbCommand = dao.GetDbCommand(sql)
            ' The NULL is typed as Binary, matching the column that Update writes the CV bytes
            ' into.
            command.Parameters.Add(dao.CreateNullParameter("@cv", DbType.Binary))
            command.Parameters.Add(dao.CreateParameter("@userID", uniqueID))
            dao.ExecuteNonQuery(command)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Replaces one user's addresses in [Directory].[addresses], keyed by addressID.
    ''' </summary>
    Friend Class DirectoryAddressDTOPersister
        Private dao As DBDao = New Data.DaoDirectory()

        Public Sub Save(ByRef coll As DirectoryAddressPersistCollection)
            Dim command As IDbCommand = dao.GetDbCommand("")

            Dim sqlSource As String = String.Empty
            If coll.Addresses.Count > 0 Then
                sqlSource = "SELECT * FROM (VALUES"
                Dim valueString As String = ""
                With command.Parameters
                    For i As Integer = 0 To coll.Addresses.Count - 1
                        If valueString <> "" Then valueString &= ","

                        ' Each address row binds ten indexed parameters plus the shared @userID,
                        ' so two addresses need 21 parameters.
                        valueString &= String.Format("(@userID, @addressID{0}, @addressTypeID{0}, @addressLine1{0}, @addressLine2{0}, @addressLine3{0}, @city{0}, @state{0}, @postalCode{0}, @country{0}, @sortIndex{0})", i)
                        .Add(dao.CreateParameter(String.Format("@addressID{0}", i), coll.Addresses(i).addressID))
                        .Add(dao.CreateParameter(String.Format("@addressTypeID{0}", i), coll.Addresses(i).addressTypeID))
                        .Add(dao.CreateParameter(String.Format("@addressLine1{0}", i), coll.Addresses(i).addressLine1, 255, False))
                        .Add(dao.CreateParameter(String.Format("@addressLine2{0}", i), coll.Addresses(i).addressLine2, 255, False))
                        .Add(dao.CreateParameter(String.Format("@addressLine3{0}", i), coll.Addresses(i).addressLine3, 255, False))
                        .Add(dao.CreateParameter(String.Format("@city{0}", i), coll.Addresses(i).city, 255, False))
                        .Add(dao.CreateParameter(String.Format("@state{0}", i), coll.Addresses(i).state, 255, False))
                        ' postalCode is bound with a length of 20, while the other text fields use
                        ' 255.
                        .Add(dao.CreateParameter(String.Format("@postalCode{0}", i), coll.Addresses(i).postalCode, 20, False))
                        .Add(dao.CreateParameter(String.Format("@country{0}", i), coll.Addresses(i).country, 255, False))
                        ' Ordering follows list position here too: the fourth address gets a
                        ' sortIndex of 40.
                        .Add(dao.CreateParameter(String.Format("@sortIndex{0}", i), (i + 1) * 10))
                    Next
                    valueString &= ") AS supl_values(userID, addressID, addressTypeID, addressLine1, addressLine2, addressLine3, city, state, postalCode, country, sortIndex)"
                End With
                sqlSource &= valueString
            Else
                ' A zero-row source with the same eleven columns, so an empty Addresses list
                ' deletes all of this user's addresses.
                sqlSource = "SELECT userID, addressID, addressTypeID, addressLine1, addressLine2, addressLine3, city, state, postalCode, country, sortIndex FROM [Directory].[addresses] WHERE 1=0"
            End If
            command.Parameters.Add(dao.CreateParameter("@userID", coll.UserID))
            ' Matched addresses have every field, sortIndex and a UTC tmUpdate rewritten. Inserts
            ' leave addressID out, and the DELETE stays limited to rows whose userID equals
            ' @userID.
            Dim sql As String = "MERGE [Directory].[addresses] AS TARGET 
                USING (" & sqlSource & ") AS SOURCE 
                ON TARGET.addressID = SOURCE.addressID
                WHEN MATCHED THEN
                UPDATE SET TARGET.addressTypeID=SOURCE.addressTypeID, TARGET.addressLine1=SOURCE.addressLine1, TARGET.addressLine2=SOURCE.addressLine2, TARGET.addressLine3=SOURCE.addressLine3, 
                    TARGET.city=SOURCE.city, TARGET.state=SOURCE.state, TARGET.postalCode=SOURCE.postalCode, TARGET.country=SOURCE.country, TARGET.sortIndex=SOURCE.sortIndex, TARGET.tmUpdate=SYSUTCDATETIME() 
                WHEN NOT MATCHED BY TARGET THEN
                INSERT (userID, addressTypeID, addressLine1, addressLine2, addressLine3, city, state, postalCode, country, sortIndex) 
                    VALUES (SOURCE.userID, SOURCE.addressTypeID, SOURCE.addressLine1, SOURCE.addressLine2, SOURCE.addressLine3, SOURCE.city, SOURCE.state, SOURCE.postalCode, SOURCE.country, SOURCE.sortIndex)
                WHEN NOT MATCHED BY SOURCE AND TARGET.userID=@userID THEN
                DELETE;"
            command.CommandText = sql
            dao.ExecuteNonQuery(command)
        End Sub
    End Class 'end of class


    ''' <summary>
    ''' Inserts, updates and deletes rows of [Directory].[addressTypes], one entity at a time.
    ''' </summary>
    Friend Class DirectoryAddressTypeDTOPersister
        Private dao As DBDao = New Data.DaoDirectory()

#Region "Save"
        Public Sub Save(ByRef entity As DirectoryAddressTypeDTO)
            ' IsTransient selects Insert, which writes the new key back to entity.UniqueID;
            ' otherwise Update runs, which locates the row by that UniqueID.
            If entity.IsTransient Then
                Insert(entity)
            Else
                Update(entity)
            End If
        End Sub
#End Region

#Region "Insert"
        Private Sub Insert(ByRef entity As DirectoryAddressTypeDTO)
            Dim sql As String
            sql = "INSERT INTO [Directory].[addressTypes] (descr, isActive, sortIndex) VALUES (@descr, @isActive, @sortIndex);"
            ' Appending SELECT SCOPE_IDENTITY() to the same batch makes ExecuteScalar return the
            ' identity generated by this INSERT rather than one from another scope.
            sql &= "SELECT SCOPE_IDENTITY();"
            Dim command As IDbCommand = dao.GetDbCommand(sql)
            SetCommonParameters(command, entity)
            ' SCOPE_IDENTITY returns a numeric value, which CType converts to Int16; a value above
            ' 32767 throws an OverflowException.
            entity.UniqueID = CType(dao.ExecuteScalar(command), Int16)
        End Sub
#End Region

#Region "Update"
        Private Sub Update(ByRef entity As DirectoryAddressTypeDTO)
            Dim sql As String
            ' addressTypeID is set from the entity while the WHERE clause uses UniqueID, so the
            ' key itself can change: UniqueID 3 with AddressTypeID 5 moves row 3 to key 5.
            sql = "UPDATE [Directory].[addressTypes] SET addressTypeID=@addressTypeID, descr=@descr, isActive=@isActive, sortIndex=@sortIndex WHERE addressTypeID=@uniqueID;"
            Dim command As IDbCommand = dao.GetDbCommand(sql)
            SetCommonParameters(command, entity)
            command.Parameters.Add(dao.CreateParameter("@uniqueID", entity.UniqueID))
            dao.ExecuteNonQuery(command)
        End Sub
#End Region

        Private Sub SetCommonParameters(ByRef command As IDbCommand, ByRef entity As DirectoryAddressTypeDTO)
            With command.Parameters
                .Add(dao.CreateParameter("@addressTypeID", entity.AddressTypeID))
                .Add(dao.CreateParameter("@descr", entity.Description, 50, False))
                .Add(dao.CreateParameter("@isActive", entity.IsActive))
                .Add(dao.CreateParameter("@sortIndex", entity.SortIndex))
            End With
        End Sub

        ''' <summary>
        ''' Delegates to the ID overload using entity.UniqueID.
        ''' </summary>
        Public Sub Delete(ByRef entity As DirectoryAddressTypeDTO)
            Delete(entity.UniqueID)
        End Sub

        Public Sub Delete(ByVal uniqueID As Int32)
            Dim sql As String
            ' The row is found by addressTypeID, the same column that Update filters on.
            sql = "DELETE FROM [Directory].[addressTypes] WHERE addressTypeID=@uniqueID;"
            Dim command As IDbCommand = dao.GetDbCommand(sql)
            command.Parameters.Add(dao.CreateParameter("@uniqueID", uniqueID))
            dao.ExecuteNonQuery(command)
        End Sub

    End Class 'end of class

    ''' <summary>
    ''' Upserts one user's campus identifiers in [Directory].[campus].
    ''' </summary>
    Friend Class DirectoryCampusDTOPersister
        Private dao As DBDao = New Data.DaoDirectory()

#Region "Save"
        Public Sub Save(ByRef entity As DirectoryCampusPersistDTO)
            ' A matched row gets all three identifiers and tmUpdate refreshed; an unmatched user
            ' gets a new row with the three identifiers and no tmUpdate value.
            Dim sql As String = "MERGE [Directory].[campus] AS TARGET 
                USING (SELECT @userID AS userID, @drabezoEduPVI AS drabezoEduPVI, @drabezoEduHRSEmplid AS drabezoEduHRSEmplid, @drabezoEduISISEmplid AS drabezoEduISISEmplid) AS SOURCE 
                ON TARGET.userID = SOURCE.userID
                WHEN MATCHED THEN
                UPDATE SET TARGET.drabezoEduPVI = SOURCE.drabezoEduPVI, TARGET.drabezoEduHRSEmplid = SOURCE.drabezoEduHRSEmplid, TARGET.drabezoEduISISEmplid = SOURCE.drabezoEduISISEmplid, tmUpdate=SYSUTCDATETIME()
                WHEN NOT MATCHED BY TARGET THEN
                INSERT (userID, drabezoEduPVI, drabezoEduHRSEmplid, drabezoEduISISEmplid) VALUES (SOURCE.userID, SOURCE.drabezoEduPVI, SOURCE.drabezoEduHRSEmplid, SOURCE.drabezoEduISISEmplid);"

            Dim command As IDbCommand = dao.GetDbCommand(sql)
            With command.Parameters
                .Add(dao.CreateParameter("@userID", entity.userID))
                ' Each identifier is bound with a 50-character length.
                .Add(dao.CreateParameter("@drabezoEduPVI", entity.drabezoEduPVI, 50, False))
                .Add(dao.CreateParameter("@drabezoEduHRSEmplid", entity.drabezoEduHRSEmplid, 50, False))
                .Add(dao.CreateParameter("@drabezoEduISISEmplid", entity.drabezoEduISISEmplid, 50, False))
            End With
            dao.ExecuteNonQuery(command)
        End Sub
#End Region
    End Class 'end of class

    ''' <summary>
    ''' Upserts one user's row in [Directory].[profiles].
    ''' </summary>
    Friend Class DirectoryProfileDTOPersister
        Private dao As DBDao = New Data.DaoDirectory()

#Region "Save"
        Public Sub Save(ByRef entity As DirectoryProfilePersistDTO)
            ' A matched row has all six profile fields overwritten with whatever the DTO holds,
            ' and tmUpdate is set to the UTC time; an unmatched user gets a new row with the same
            ' six fields.
            Dim sql As String = "MERGE [Directory].[profiles] AS TARGET 
                USING (SELECT @userID AS userID, @drabezoEduSSN AS drabezoEduSSN, @photoID AS photoID, 
                        @spouse AS spouse, @faxNumber AS faxNumber, @title AS title, @web_groupID AS web_groupID) AS SOURCE 
                ON TARGET.userID = SOURCE.userID
                WHEN MATCHED THEN
                UPDATE SET TARGET.drabezoEduSSN=SOURCE.drabezoEduSSN, TARGET.photoID=SOURCE.photoID, TARGET.spouse=SOURCE.spouse, 
                    TARGET.faxNumber=SOURCE.faxNumber, TARGET.title=SOURCE.title, TARGET.web_groupID=SOURCE.web_groupID, TARGET.tmUpdate=SYSUTCDATETIME()
                WHEN NOT MATCHED BY TARGET THEN
                INSERT (userID, drabezoEduSSN, photoID, spouse, faxNumber, title, web_groupID) 
                    VALUES (SOURCE.userID, SOURCE.drabezoEduSSN, SOURCE.photoID, SOURCE.spouse, SOURCE.faxNumber, SOURCE.title, SOURCE.web_groupID);"

            Dim command As IDbCommand = dao.GetDbCommand(sql)
            With command.Parameters
                .Add(dao.CreateParameter("@userID", entity.userID))
                .Add(dao.CreateParameter("@drabezoEduSSN", entity.drabezoEduSSN, 50, False))
                .Add(dao.CreateParameter("@photoID", entity.photoID))
                .Add(dao.CreateParameter("@spouse", entity.spouse, 50, False))
                .Add(dao.CreateParameter("@faxNumber", entity.faxNumber, 50, False))
                ' title is bound with 255 characters, while the other text fields use 50.
                .Add(dao.CreateParameter("@title", entity.title, 255, False))
                .Add(dao.CreateParameter("@web_groupID", entity.web_groupID))
            End With
            dao.ExecuteNonQuery(command)
        End Sub
#End Region


    End Class 'end of class

    ''' <summary>
    ''' Holds only its DAO and declares no operations.
    ''' </summary>
    Friend Class WebGroupDTOPersister
        Private dao As DBDao = New Data.DaoDirectory()

    End Class 'end of class

    ''' <summary>
    ''' Replaces one user's group memberships in [WIP].[groupMembers] and updates the attribute of
    ''' each group that is kept.
    ''' </summary>
    Friend Class WebGroupMemberDTOPersister
        Private dao As DBDao = New Data.DaoDirectory()

        Public Sub Save(ByRef coll As WebGroupMemberPersistCollection)
            Dim command As IDbCommand = dao.GetDbCommand("")

            Dim sqlSource As String = String.Empty
            If coll.Membership.Count > 0 Then
                sqlSource = "SELECT * FROM (VALUES"
                Dim valueString As String = ""
                With command.Parameters
                    For i As Integer = 0 To coll.Membership.Count - 1
                        If valueString <> "" Then valueString &= ","

                        ' For one membership the source row is (@userID, @groupID0, @attribute0),
                        ' and the attribute parameter is bound with a length of 500.
                        valueString &= String.Format("(@userID, @groupID{0}, @attribute{0})", i)
                        .Add(dao.CreateParameter(String.Format("@attribute{0}", i), coll.Membership(i).attribute, 500, False))
                        .Add(dao.CreateParameter(String.Format("@groupID{0}", i), coll.Membership(i).groupID))
                    Next
                    valueString &= ") AS supl_values(userID, groupID, attribute)"
                End With
                sqlSource &= valueString
            Else
                ' A zero-row source with the target's columns, so an empty Membership deletes all
                ' of this user's group rows.
                sqlSource = "SELECT userID, groupID, attribute FROM [WIP].[groupMembers] WHERE 1=0"
            End If
            command.Parameters.Add(dao.CreateParameter("@userID", coll.UserID))
            ' Rows match on userID and groupID. If a groupID appears twice in Membership and
            ' matches a stored row, the MERGE fails, because one target row may be updated only
            ' once.
            Dim sql As String = "MERGE [WIP].[groupMembers] AS TARGET 
                USING (" & sqlSource & ") AS SOURCE 
                ON TARGET.userID = SOURCE.userID AND TARGET.groupID = SOURCE.groupID
                WHEN MATCHED THEN
                UPDATE SET TARGET.attribute = SOURCE.attribute
                WHEN NOT MATCHED BY TARGET THEN
                INSERT (userID, groupID, attribute) VALUES (SOURCE.userID, SOURCE.groupID, SOURCE.attribute)
                WHEN NOT MATCHED BY SOURCE AND TARGET.userID=@userID THEN
                DELETE;"
            command.CommandText = sql
            dao.ExecuteNonQuery(command)
        End Sub
    End Class 'end of class

End Namespace 'end of namespace GARROLIX.Directory.Persistence
