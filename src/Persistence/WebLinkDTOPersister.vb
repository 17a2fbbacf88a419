' Brings a person's rows in the WIP links table in line with a WebLinkPersistCollection through
' one MERGE. Save turns the collection into an inline VALUES table with one row per link and
' numbered parameters, then matches it on linkID. Matching rows are updated, new links are
' inserted, and that user's rows missing from the collection are deleted.
Namespace Persistence
    Friend Class WebLinkDTOPersister

#Region " Fields "

        Private dao As BELNOVIK.Core.Data.DBDao

#End Region

#Region " Constructors "

        Public Sub New()
            MyBase.New()
            dao = New Data.DaoDirectory()
        End Sub

#End Region

#Region " Methods: Save "

        ''' <summary>
        ''' Saves Web links for a person.  Note that previous links of the person that are not in the collection are deleted.
        ''' </summary>
        Public Sub Save(ByRef coll As WebLinkPersistCollection)
            'Save the links
            Dim command As System.Data.IDbCommand = dao.GetDbCommand("")
            Dim sql As String = String.Empty
            ' With no links, an empty SELECT over the same columns keeps the MERGE valid. Nothing
            ' matches, so every existing row for the user falls into the DELETE branch.
            If (coll.Links.Count > 0) Then
                sql = "SELECT * FROM (VALUES"
                Dim values As String = ""
                With command.Parameters
                    For j As Integer = 0 To coll.Links.Count - 1
                        If values <> "" Then
                            values &= ","
                        End If
                        ' Each link gets its own suffixed parameter names, so the third link (j=2)
                        ' uses @linkID2 and @link2. All rows share the single @userID added after
                        ' the loop.
                        values &= String.Format("(@userID, @linkID{0}, @extra{0}, @linkText{0}, @link{0}, @sortIndex{0})", j)

                        .Add(dao.CreateParameter(String.Format("@linkID{0}", j), coll.Links(j).linkID))
                        .Add(dao.CreateParameter(String.Format("@extra{0}", j), coll.Links(j).extra, 255, False))
                        .Add(dao.CreateParameter(String.Format("@linkText{0}", j), coll.Links(j).linkText, 255, False))
                        .Add(dao.CreateParameter(String.Format("@link{0}", j), coll.Links(j).link, 500, False))
                        ' Sort order follows position in the collection in steps of 10: j=0 gives
                        ' 100, j=1 gives 110 and j=2 gives 120.
                        .Add(dao.CreateParameter(String.Format("@sortIndex{0}", j), (j + 10) * 10))
                    Next
                    values &= ") AS supl_values(userID, linkID, extra, linkText, link, sortIndex)"
                End With
                sql &= values
            Else
                sql = "SELECT userID, linkID, extra, linkText, link, sortIndex FROM [WIP].[links] WHERE 1=0"
            End If
            command.Parameters.Add(dao.CreateParameter("@userID", coll.UserID))

            ' The TARGET.userID=@userID condition limits deletion to this person. Without it,
            ' every other user's links would also be absent from SOURCE and would be deleted.
            sql = "MERGE [WIP].[links] AS TARGET 
                USING (" & sql & ") AS SOURCE 
                ON TARGET.linkID = SOURCE.linkID 
                WHEN MATCHED THEN
                UPDATE SET TARGET.extra = SOURCE.extra, TARGET.linkText = SOURCE.linkText, TARGET.link = SOURCE.link, TARGET.sortIndex = SOURCE.sortIndex
                WHEN NOT MATCHED BY TARGET THEN
                INSERT (userID, extra, linkText, link, sortIndex) VALUES (SOURCE.userID, SOURCE.extra, SOURCE.linkText, SOURCE.link, SOURCE.sortIndex)
                WHEN NOT MATCHED BY SOURCE AND TARGET.userID=@userID THEN
                DELETE;"
            ' The text is set only now because the parameters were added while the statement was
            ' still being assembled.
            command.CommandText = sql
            dao.ExecuteScalar(command)
        End Sub

#End Region

    End Class
End Namespace
