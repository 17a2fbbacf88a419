''' <summary>
''' Data contract pairing a title with an organization, both serialized. Each starts as an empty
''' string unless the two-argument constructor assigns it.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class Affiliation
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Null arguments replace the empty-string defaults.
    ''' </summary>
    Public Sub New(ByVal title As String, ByVal organization As String)
        Me.Title = title
        Me.Organization = organization
    End Sub

    ''' <summary>
    ''' Only members carrying DataMember take part in data contract serialization.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property Title As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property Organization As String = ""

End Class
