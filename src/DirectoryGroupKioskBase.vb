Imports System.Runtime.Serialization

''' <summary>
''' The base for object that can act as a "kiosk group" with people in it. i.e. a subgroup of the directory.
''' </summary>
''' <remarks>Different variant of group people can be found in <see cref="GARROLIX.Directory"/></remarks>
<DataContract()> _
Public Class DirectoryGroupKioskBase

    ''' <summary>
    ''' Strings start empty rather than Nothing, so kiosk code can read them without null
    ''' checks. GroupID and SortIndex start at -1 until assigned. SortIndex is a Short, so
    ''' values must stay within -32768 to 32767.
    ''' </summary>
    Public Sub New()
        Me.GroupID = -1
        Me.Description = ""
        Me.Abbreviation = ""
        Me.SortIndex = -1
    End Sub

    ''' <summary>
    ''' The kiosk group's unique ID.
    ''' </summary>
    <DataMember()> _
    Public Property GroupID As Integer

    ''' <summary>
    ''' The description for the kiosk group. i.e. <c>Resident Advisors</c>
    ''' </summary>
    <DataMember()> _
    Public Property Description As String

    ''' <summary>
    ''' The abbreviation for the group, just in case we need to refer to it quickly. Not used any place important.
    ''' </summary>
    <DataMember()> _
    Public Property Abbreviation As String

    ''' <summary>
    ''' The sort order of the groups within it's group.
    ''' </summary>
    <DataMember()> _
    Public Property SortIndex As Short

End Class
