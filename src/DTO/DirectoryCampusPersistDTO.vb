' Holds the campus identity numbers for one directory user, filled either with blanks or by
' copying from a DirectoryPersonPersistDTO.
Imports System.Runtime.Serialization

Namespace DTO
<DataContract()> _
Public Class DirectoryCampusPersistDTO

    Public Sub New()
        userID = -1
        drabezoEduPVI = ""
        drabezoEduHRSEmplid = ""
        drabezoEduISISEmplid = ""
    End Sub

    ''' <summary>
    ''' person must not be Nothing, since its members are read without a check; a Nothing string on
    ''' person is copied as Nothing, replacing the empty default set just above.
    ''' </summary>
    Public Sub New(ByVal person As DirectoryPersonPersistDTO)
        userID = -1
        drabezoEduPVI = ""
        drabezoEduHRSEmplid = ""
        drabezoEduISISEmplid = ""

        userID = person.UserID
        drabezoEduPVI = person.drabezoEduPVI
        drabezoEduHRSEmplid = person.drabezoEduHRSEmplid
        drabezoEduISISEmplid = person.drabezoEduISISEmplid

    End Sub

#Region "Properties"

    <DataMember()> _
    Public Property userID() As Integer

    <DataMember()> _
    Public Property drabezoEduPVI() As String

    <DataMember()> _
    Public Property drabezoEduHRSEmplid() As String

    <DataMember()> _
    Public Property drabezoEduISISEmplid() As String

#End Region

End Class
End Namespace
