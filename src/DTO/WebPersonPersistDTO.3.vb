Imports System.Runtime.Serialization
Imports GARROLIX.Identity
Imports GARROLIX.Instruction
Imports Microsoft.VisualBasic

Namespace DTO
    ''' <summary>
    ''' DTO for displaying a person on the website directory
    ''' </summary>
    <DataContract>
    Public Class WebPersonPersistDTO
        Implements IInstructorCourseLink, IIdentityPerson

        ''' <summary>
        ''' User ID
        ''' </summary>
        Public Property UserID As Integer = -1

        ''' <summary>
        ''' Id of the person's photo
        ''' </summary>
        <DataMember>
        Public Property PhotoID As Integer? ' Personal Property

        ''' <summary>
        ''' Is person enabled
        ''' </summary>
        <DataMember>
        Public Property IsEnabled As Boolean = True

        ''' <summary>
        ''' Show person's photo
        ''' </summary>
        <DataMember>
        Public Property ShowPhoto As Boolean = True

        ''' <summary>
        ''' Show person's email
        ''' </summary>
        <DataMember>
        Public Property ShowEmail As Boolean = True

        ''' <summary>
        ''' Last name (surname)
        ''' </summary>
        <DataMember>
        Public Property LastName As String = ""

        ''' <summary>
        ''' First name
        ''' </summary>
        <DataMember>
        Public Property FirstName As String = ""

        ''' <summary>
        ''' Middle name
        ''' </summary>
        <DataMember>
        Public Property MiddleName As String = ""

        ''' <summary>
        ''' Display name
        ''' </summary>
        <DataMember>
        Public Property DisplayName As String = ""

        ''' <summary>
        ''' Username
        ''' </summary>
        <DataMember>
        Public Property Username As String = "" Implements IIdentityPerson.Username

        ''' <summary>
        ''' Email
        ''' </summary>
        <DataMember>
        Public Property Email As String = ""

        ''' <summary>
        ''' Affiliations of the person
        ''' </summary>
        <DataMember>
        Public Property Affiliations As IList(Of WebAffiliationPersistDTO) = New List(Of WebAffiliationPersistDTO)

        ''' <summary>
        ''' Weblinks of the person
        ''' </summary>
        <DataMember>
        Public Property WebLinks As IList(Of WebLinkPersistDTO) = New List(Of WebLinkPersistDTO)

#Region "IInstructorCourseLink"

        ''' <summary>
        ''' Courses taught by the person
        ''' </summary>
        <DataMember>
        Public Property courses As IList(Of Integer) = New List(Of Integer) Implements IInstructorCourseLink.courses

#End Region

#Region "Personal Fields"

        ''' <summary>
        ''' Personal website url
        ''' </summary>
        <DataMember>
        Public Property personalWeb As String = "" Implements IInstructorCourseLink.personalWeb

        ''' <summary>
        ''' The office hour of the person
        ''' </summary>
        <DataMember>
        Public Property OfficeHours As String = "" Implements IInstructorCourseLink.OfficeHours

        ''' <summary>
        ''' The message on vacation
        ''' </summary>
        <DataMember>
        Public Property OnLeave As String = "" Implements IInstructorCourseLink.OnLeave

        ''' <summary>
        ''' The research interests
        ''' </summary>
        <DataMember>
        Public Property Interests As String = "" Implements IInstructorCourseLink.Interests

        ''' <summary>
        ''' The education information
        ''' </summary>
        <DataMember>
        Public Property Education As String = "" Implements IInstructorCourseLink.Education

        ''' <summary>
        ''' The narrative information
        ''' </summary>
        <DataMember>
        Public Property Narrative As String = "" Implements IInstructorCourseLink.Narrative

        ''' <summary>
        ''' The google scholar information
        ''' </summary>
        <DataMember>
        Public Property GoogleScholar As String = "" Implements IInstructorCourseLink.GoogleScholar

#End Region

    End Class
End Namespace
