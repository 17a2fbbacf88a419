''' <summary>
''' Serializable group record whose ID and sort index default to -1 until filled, and which starts
''' active.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class WebGroup
    <Runtime.Serialization.DataMember()>
    Public Property GroupID As Integer = -1
    <Runtime.Serialization.DataMember()>
    Public Property Description As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property IsActive As Boolean = True
    <Runtime.Serialization.DataMember()>
    Public Property SortIndex As Short = -1
End Class
