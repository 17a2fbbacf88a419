' Carries a graduate person's job-market profile fields toward storage. An instance is built
' either empty or by copying seven fields from a WebGradPersonPersistDTO.
Imports System.Runtime.Serialization
Imports GARROLIX.Directory.DTO

''' <summary>
''' WebGradProfilePersistDTO is primarily a wrapper for certain fields in the WebGradPersonPersistDTO, storing a subset of those fields into the web_grad_profile table.
''' </summary>
<DataContract()>
Public Class WebGradProfilePersistDTO
    <DataMember()>
    Public Property userID As Integer = -1
    <DataMember()>
    Public Property list_jobmarket As Boolean = True
    <DataMember()>
    Public Property degreeID As Short = -1
    <DataMember()>
    Public Property advisors As String = ""
    <DataMember()>
    Public Property jobmarket_paper_title As String = ""
    <DataMember()>
    Public Property jobmarket_paper_link As String = ""
    <DataMember()>
    Public Property jobmarket_approval As Short = -1

    ''' <summary>
    ''' The empty constructor keeps this class's defaults (listing True, degree -1, approval -1),
    ''' which differ from the person DTO's defaults of False, 1 and 1.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal person As WebGradPersonPersistDTO)
        Me.New()
        ' person.UserID is not a data member, so it holds a real ID here only if code set it on
        ' the source, and a Nothing person throws NullReferenceException.
        Me.userID = person.UserID
        Me.list_jobmarket = person.ListOnJobMarketSite
        Me.degreeID = person.DegreeID
        Me.advisors = person.Advisors
        Me.jobmarket_paper_title = person.JobMarketPaperTitle
        Me.jobmarket_paper_link = person.JobMarketPaperLink
        Me.jobmarket_approval = person.JobMarketApproval
    End Sub

End Class
