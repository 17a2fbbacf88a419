''' <summary>
''' OperationalArea holds one area's ID, description and sort order. OperationalAreaListing copies
''' those values and adds the people listed under the area.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class OperationalArea
    <Runtime.Serialization.DataMember()>
    Public Property OpAreaID As Short = -1
    <Runtime.Serialization.DataMember()>
    Public Property Description As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property SortIndex As Short = -1
    ''' <summary>
    ''' This flag has no DataMember, so it is left out of the data contract and does not survive
    ''' serialization.
    ''' </summary>
    Public Property IsActive As Boolean = True
End Class
<Runtime.Serialization.DataContract()>
Public Class OperationalAreaListing
    Inherits OperationalArea
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Copies four fields, and People comes from its initializer as an empty list. A Nothing area
    ''' throws.
    ''' </summary>
    Public Sub New(ByVal area As OperationalArea)
        Me.New()
        Me.Description = area.Description
        Me.IsActive = area.IsActive
        Me.OpAreaID = area.OpAreaID
        Me.SortIndex = area.SortIndex
    End Sub
    <Runtime.Serialization.DataMember()>
    Public Property People As System.Collections.Generic.IList(Of DirectoryPerson) = New System.Collections.Generic.List(Of DirectoryPerson)
End Class
