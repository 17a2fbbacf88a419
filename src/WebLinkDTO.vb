' Serializable web link tied to a user, with link text, target, extra text and a sort position;
' IDs and sort index start at -1 and strings empty.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class WebLinkDTO

Public Sub New()
    Me.linkID = -1
    Me.userID = -1
    Me.extra = ""
    Me.linkText = ""
    Me.link = ""
    Me.sortIndex = -1
End Sub

<DataMember()> Public Property linkID As Integer
<DataMember()> Public Property userID As Integer
<DataMember()> Public Property extra As String
<DataMember()> Public Property linkText As String
<DataMember()> Public Property link As String
<DataMember()> Public Property sortIndex As Short

End Class
