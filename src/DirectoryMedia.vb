''' <summary>
''' Serializable directory records: DirectoryMedia describes one media entry, and
''' DirectoryPersonMedia carries one person's directory fields together with a list of those
''' entries. Numeric IDs and sort indexes default to -1 and strings default to empty, so an unfilled
''' record can be recognised without nulls.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class DirectoryMedia
    <Runtime.Serialization.DataMember()>
    Public Property MediaID As Short = -1
    <Runtime.Serialization.DataMember()>
    Public Property Description As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property SortIndex As Short = -1
    <Runtime.Serialization.DataMember()>
    Public Property IsActive As Boolean = True
    <Runtime.Serialization.DataMember()>
    Public Property Notes As String = ""
End Class
<Runtime.Serialization.DataContract()>
Public Class DirectoryPersonMedia
    ''' <summary>
    ''' Property initializers run before this body, so Media is first set to Nothing and then
    ''' replaced here. An instance built with New therefore starts with an empty, writable list.
    ''' </summary>
    Public Sub New()
        Me.Media = New System.Collections.Generic.List(Of DirectoryMedia)
    End Sub

    <Runtime.Serialization.DataMember()>
    Public Property UserID As Integer = -1
    <Runtime.Serialization.DataMember()>
    Public Property PhotoID As Integer = -1
    <Runtime.Serialization.DataMember()>
    Public Property IsEnabled As Boolean = True
    <Runtime.Serialization.DataMember()>
    Public Property LastName As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property FirstName As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property MiddleName As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property DisplayName As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property sAMAccountName As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property Email As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property OfficeAddress As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property OfficePhone As String = ""
    ''' <summary>
    ''' Media is declared as IList, so a caller may assign any list implementation, including
    ''' Nothing.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property Media As System.Collections.Generic.IList(Of DirectoryMedia) = Nothing
End Class
