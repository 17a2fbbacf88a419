' Minimal serializable person entry for kiosk group listings, carrying only the ID, name parts and
' one office string. The ID defaults to -1 and each string to empty, so an unfilled entry
' serializes without nulls.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class DirectoryPersonKioskList
    Public Sub New()
        Me.UserID = -1
        Me.LastName = ""
        Me.FirstName = ""
        Me.MiddleName = ""
        Me.DisplayName = ""
        Me.Office = ""
    End Sub

    <DataMember()>
    Public Property UserID As Integer
    <DataMember()>
    Public Property LastName As String
    <DataMember()>
    Public Property FirstName As String
    <DataMember()>
    Public Property MiddleName As String
    <DataMember()>
    Public Property DisplayName As String

    ''' <summary>
    ''' The person's Office is the Best office known to the system.
    ''' </summary>
    <DataMember()>
    Public Property Office As String
End Class
