' Carries one person's profile as a serializable data contract. It holds identity, display flags,
' name and contact fields, lists of affiliations, links and course integers, and free-text profile
' sections. Instances built with New start with empty strings, true flags and empty lists.
Option Strict On
Option Explicit On 
Imports System.Runtime.Serialization

Namespace DTO
    <DataContract()>
    Public Class WebPersonPersistDTO
        ''' <summary>
        ''' Code-built instances start at -1. DataContractSerializer skips constructors and
        ''' initializers, so a deserialized object lacking this member holds 0.
        ''' </summary>
        <DataMember()> Public Property UserID As Integer = -1
        ''' <summary>
        ''' Nullable, so a missing photo stays Nothing rather than a number.
        ''' </summary>
        <DataMember()> Public Property PhotoID As Integer?
        <DataMember()> Public Property IsEnabled As Boolean = True
        <DataMember()> Public Property ShowPhoto As Boolean = True
        <DataMember()> Public Property ShowEmail As Boolean = True

        'common name properties
        <DataMember()> Public Property LastName As String = ""
        <DataMember()> Public Property FirstName As String = ""
        <DataMember()> Public Property MiddleName As String = ""
        <DataMember()> Public Property DisplayName As String = ""

        'common contact properties
        <DataMember()> Public Property sAMAccountName As String = ""
        <DataMember()> Public Property Email As String = ""

        'public affiliation content
        <DataMember()> Public Property Affiliations As IList(Of WebAffiliationPersistDTO) = Nothing
        'public links
        <DataMember()> Public Property WebLinks As IList(Of WebLinkPersistDTO) = Nothing
        <DataMember()> Public Property Courses As IList(Of Integer) = Nothing

        ''' <summary>
        ''' Text sections default to empty strings, not Nothing, for code-built instances.
        ''' </summary>
        <DataMember()> Public Property personalWeb As String = ""
        <DataMember()> Public Property OfficeHours As String = ""
        <DataMember()> Public Property OnLeave As String = ""
        <DataMember()> Public Property Interests As String = ""
        <DataMember()> Public Property Education As String = ""
        <DataMember()> Public Property Narrative As String = ""
        <DataMember()> Public Property GoogleScholar As String = ""

        ''' <summary>
        ''' Field initializers run before this body, so these empty lists replace the Nothing
        ''' defaults and callers can add items without a null check.
        ''' </summary>
        Public Sub New()
            Affiliations = New List(Of WebAffiliationPersistDTO)
            WebLinks = New List(Of WebLinkPersistDTO)
            Courses = New List(Of Integer)
        End Sub
    End Class

End Namespace
