''' <summary>
''' Data contract describing a degree entry. DegreeID and SortIndex start at -1 and IsActive at True
''' until a caller sets them.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class GradDegree

    <Runtime.Serialization.DataMember()>
    Public Property DegreeID As Short = -1
    <Runtime.Serialization.DataMember()>
    Public Property Description As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property IsActive As Boolean = True
    <Runtime.Serialization.DataMember()>
    Public Property SortIndex As Short = -1

End Class
