''' <summary>
''' Serializable set of one user's graduate web details, keyed by UserID.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class WebInformationGradDetail
    <Runtime.Serialization.DataMember()>
    Public Property UserID As Integer = -1
    ''' <summary>
    ''' Defaults to False, while ListOnJobMarketSite defaults to True, so a new record has listing
    ''' switched on and no CV marked.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property HasCV As Boolean = False
    <Runtime.Serialization.DataMember()>
    Public Property PersonalWebsite As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property Education As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property ListOnJobMarketSite As Boolean = True
    <Runtime.Serialization.DataMember()>
    Public Property Degree As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property Advisors As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property JobMarketPaperTitle As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property JobMarketPaperLink As String = ""

End Class
