' Holds a directory person's names and account name as a data contract and implements
' IIdentityPerson. The constructor starts UserID at -1 and every string at empty. UserID has no
' DataMember attribute, so only the names and Username are serialized.
Imports GARROLIX.Directory
Imports System.Runtime.Serialization

Namespace Global.GARROLIX.Identity
    <DataContract()> Public Class IdentityPerson
        Implements IIdentityPerson

        Private _sAMAccountName As String

        Public Sub New()
            UserID = -1
            LastName = ""
            FirstName = ""
            MiddleName = ""
            DisplayName = ""

            Me.Username = ""

        End Sub

        Public Property UserID As Integer Implements IIdentityPerson.UserID


        <DataMember()> Public Property LastName As String


        <DataMember()> Public Property FirstName As String


        <DataMember()> Public Property MiddleName As String


        <DataMember()> Public Property DisplayName As String

        ''' <summary>
        ''' The value is stored in _sAMAccountName, which matches the column the service's
        ''' account-name lookup filters on.
        ''' </summary>
        <DataMember()> Public Property Username As String Implements IIdentityPerson.Username
            Get
                Return _sAMAccountName
            End Get
            Set(value As String)
                _sAMAccountName = value
            End Set
        End Property

    End Class
End Namespace
