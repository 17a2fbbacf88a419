' Writes rows of the Lookup us_states table from a USStateDTO and removes them by key. Save sends
' a transient entity to Insert and any other entity to Update. Both build their parameters through
' SetCommonParameters, and Update adds the key used in its WHERE clause. Insert reads the new
' identity back in the same round trip and stores it on the entity, so a later Save on the same
' object goes down the Update path. Every statement runs through the DaoDirectory created with the
' persister.
Namespace Persistence
    Friend Class USStateDTOPersister

#Region " Fields "

        ''' <summary>
        ''' Created in the constructor and used for every command and parameter this class builds.
        ''' </summary>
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
        ''' IsTransient decides the path. After a successful Insert the entity carries its database
        ''' id, so saving it again updates that row instead of adding a second one.
        ''' </summary>
        Public Sub Save(ByRef entity As DTO.USStateDTO)
            If entity.IsTransient() Then
                Insert(entity)
            Else
                Update(entity)
            End If
        End Sub

        ''' <summary>
        ''' The database numbers the row, and the result of SELECT SCOPE_IDENTITY() is then stored
        ''' in UniqueID.
        ''' </summary>
        Private Sub Insert(ByRef entity As DTO.USStateDTO)
            Dim sql As String = "INSERT INTO [Lookup].[us_states] (name, abbreviation, country, type, sort, status, occupied, notes, fips_state, assoc_press, standard_federal_region, census_region, census_region_name, census_division, census_division_name, circuit_court) VALUES (@name, @abbreviation, @country, @type, @sort, @status, @occupied, @notes, @fips_state, @assoc_press, @standard_federal_region, @census_region, @census_region_name, @census_division, @census_division_name, @circuit_court);"
            ' Both statements go in one command so that SCOPE_IDENTITY returns the id produced by
            ' this INSERT. SQL Server returns it as a numeric value, which CInt converts for
            ' UniqueID.
            sql &= "SELECT SCOPE_IDENTITY();"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            SetCommonParameters(command, entity)
            entity.UniqueID = CInt(dao.ExecuteScalar(command))

        End Sub

        Private Sub Update(ByRef entity As DTO.USStateDTO)
            ' The row is located by @uniqueID, taken from entity.UniqueID, while @id supplies the
            ' value written to the id column.
            Dim sql As String = "UPDATE [Lookup].[us_states] SET id=@id, name=@name, abbreviation=@abbreviation, country=@country, type=@type, sort=@sort, status=@status, occupied=@occupied, notes=@notes, fips_state=@fips_state, assoc_press=@assoc_press, standard_federal_region=@standard_federal_region, census_region=@census_region, census_region_name=@census_region_name, census_division=@census_division, census_division_name=@census_division_name, circuit_court=@circuit_court WHERE id=@uniqueID;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            SetCommonParameters(command, entity)
            ' Added here and not in SetCommonParameters because only the UPDATE has a WHERE clause
            ' that reads it.
            command.Parameters.Add(dao.CreateParameter("@uniqueID", entity.UniqueID))
            dao.ExecuteNonQuery(command)
        End Sub

        ''' <summary>
        ''' Insert and Update both use this list, so a new column must be added here and in both SQL
        ''' strings. Text columns get a length argument of 255; id and sort are passed without one.
        ''' </summary>
        Private Sub SetCommonParameters(ByRef command As System.Data.IDbCommand, ByRef entity As DTO.USStateDTO)
            With command.Parameters
                .Add(dao.CreateParameter("@id", entity.id))
                .Add(dao.CreateParameter("@name", entity.name, 255, False))
                .Add(dao.CreateParameter("@abbreviation", entity.abbreviation, 255, False))
                .Add(dao.CreateParameter("@country", entity.country, 255, False))
                .Add(dao.CreateParameter("@type", entity.type, 255, False))
                .Add(dao.CreateParameter("@sort", entity.sort))
                .Add(dao.CreateParameter("@status", entity.status, 255, False))
                .Add(dao.CreateParameter("@occupied", entity.occupied, 255, False))
                .Add(dao.CreateParameter("@notes", entity.notes, 255, False))
                .Add(dao.CreateParameter("@fips_state", entity.fips_state, 255, False))
                .Add(dao.CreateParameter("@assoc_press", entity.assoc_press, 255, False))
                .Add(dao.CreateParameter("@standard_federal_region", entity.standard_federal_region, 255, False))
                .Add(dao.CreateParameter("@census_region", entity.census_region, 255, False))
                .Add(dao.CreateParameter("@census_region_name", entity.census_region_name, 255, False))
                .Add(dao.CreateParameter("@census_division", entity.census_division, 255, False))
                .Add(dao.CreateParameter("@census_division_name", entity.census_division_name, 255, False))
                .Add(dao.CreateParameter("@circuit_court", entity.circuit_court, 255, False))
            End With
        End Sub

#End Region

#Region " Methods: Delete "

        ''' <summary>
        '''  Deletes the state based on its uniqueID
        ''' </summary>
        Public Sub Delete(ByRef entity As DTO.USStateDTO)
            ' Forwards to the integer overload so that both entry points issue the same DELETE.
            Delete(entity.UniqueID)
        End Sub

        ''' <summary>
        '''  Deletes the state based on its uniqueID
        ''' </summary>
        Public Sub Delete(ByVal uniqueID As Integer)
            Dim sql As String = "DELETE FROM [Lookup].[us_states] WHERE id=@uniqueID;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            command.Parameters.Add(dao.CreateParameter("@uniqueID", uniqueID))
            ' If no row has this id, the DELETE affects nothing and the statement itself raises no
            ' error.
            dao.ExecuteNonQuery(command)
        End Sub
#End Region

    End Class
End Namespace
