' Looks up a single enabled person in the Directory.vwPeople view, either by user id or by account
' name, and returns it as an IdentityPerson. The constructor creates the DaoIdentity and the
' IdentityMapperFactory that both GetPerson overloads use. Each overload builds a parameterized
' command, adds its one parameter, and passes the command and the mapper factory to GetSingle,
' which maps the row.
Imports GARROLIX.Directory
Imports BELNOVIK.Core.Data.Mappers
Imports BELNOVIK.Core.Data

Namespace Global.GARROLIX.Identity.Services
    ''' <summary>
    ''' Identity person service.
    ''' </summary>
    ''' <remarks>
    ''' Data access involves a view, no writing is performed.
    ''' </remarks>
    Public Class IdentityPersonService


        Public Sub New()
            MyBase.New()
            dao = New Data.DaoIdentity
            _MapperFactory = New DataMappers.IdentityMapperFactory
        End Sub

        Private dao As BELNOVIK.Core.Data.DBDao
        Private _MapperFactory As IDataMapperFactory
        Public ReadOnly Property MapperFactory As BELNOVIK.Core.Data.Mappers.IDataMapperFactory
            Get
                Return _MapperFactory
            End Get
        End Property

        Public Function GetPerson(userID As Integer) As IdentityPerson
            ' Because of the isEnabled=1 filter, a disabled person is not returned even when the
            ' id matches.
            Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM Directory.[vwPeople] WHERE isEnabled=1 AND userID=@userID;")
            cmd.Parameters.Add(dao.CreateParameter("@userID", userID))
            Return dao.GetSingle(Of IdentityPerson)(cmd, MapperFactory)
        End Function

        Public Function GetPerson(sAMAccountName As String) As IdentityPerson
            Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM Directory.[vwPeople] WHERE isEnabled=1 AND sAMAccountName=@sAMAccountName;")
            cmd.Parameters.Add(dao.CreateParameter("@sAMAccountName", sAMAccountName, 255, False))
            Return dao.GetSingle(Of IdentityPerson)(cmd, MapperFactory)
        End Function

    End Class


End Namespace
