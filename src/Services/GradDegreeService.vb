Namespace Services
    ''' <summary>
    ''' Reads degree rows from [WIP].[degrees]; the list read filters on isActive, while the single
    ''' read by id does not.
    ''' </summary>
    Public Class GradDegreeService

#Region " Members "

        Private dao As BELNOVIK.Core.Data.DBDao
        Private ReadOnly MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory = Nothing

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Each instance creates its own DaoDirectory and DirectoryMapperFactory, and both methods
        ''' reuse them.
        ''' </summary>
        Public Sub New()
            dao = New Data.DaoDirectory()
            MapperFactory = New DataMappers.DirectoryMapperFactory
        End Sub

#End Region

#Region " Data access "

        ''' <summary>
        ''' Only active degrees, in sortIndex order.
        ''' </summary>
        Public Function GetActive() As IList(Of GradDegree)
            ' A degree with isActive=0 is left out of this list but can still be loaded by
            ' GetDegree, so a saved record that points at a retired degree still resolves.
            Dim sql As String = "SELECT * FROM [WIP].[degrees] WHERE isActive=1 ORDER BY sortIndex;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            Return dao.GetList(Of GradDegree)(command, MapperFactory)
        End Function

        ''' <summary>
        ''' Returns the degree whatever its isActive value.
        ''' </summary>
        Public Function GetDegree(ByVal degreeID As Int32) As GradDegree
            Dim sql As String = "SELECT * FROM [WIP].[degrees] WHERE degreeID=@degreeID;"
            Dim command As System.Data.IDbCommand = dao.GetDbCommand(sql)
            ' For GetDegree(5), the value 5 is bound to @degreeID rather than written into the SQL
            ' text.
            command.Parameters.Add(dao.CreateParameter("@degreeID", degreeID))
            ' GetSingle is used because degreeID selects one row, and the mapper factory builds
            ' the GradDegree from it.
            Return dao.GetSingle(Of GradDegree)(command, MapperFactory)
        End Function

#End Region

    End Class
End Namespace
