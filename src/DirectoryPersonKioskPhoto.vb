Imports System.Runtime.Serialization

<DataContract()> _
Public Class DirectoryPersonKioskPhoto
    Public Sub New()
        Me.UserID = -1
        ' PhotoID starts at -1 while ShowPhoto starts True. Whoever fills this object must set
        ' ShowPhoto False when there is no photo, because clients are told to check that flag
        ' rather than the ID.
        Me.PhotoID = -1
        Me.ShowPhoto = True
        Me.DisplayName = ""
    End Sub


    <DataMember()>
    Public Property UserID As Integer
    ''' <summary>
    ''' The person's photo id, may not exist. In this case, it can be assumed it does not exist if <see cref="ShowPhoto"/> is returned false.
    ''' </summary>
    <DataMember()>
    Public Property PhotoID As Integer
    ''' <summary>
    ''' If the person has a photo, that the person would like to show.
    ''' </summary>
    <DataMember()>
    Public Property ShowPhoto As Boolean
    ''' <summary>
    ''' The name we can use to identify a person in text.
    ''' </summary>
    <DataMember()>
    Public Property DisplayName As String
End Class
