Imports System.Runtime.Serialization
Imports GARROLIX.Instruction

''' <summary>
''' Detailed web information passed back by the web information web service.
''' </summary>
<DataContract()> Public Class WebInformationDetail

    ''' <summary>
    ''' DataContractSerializer does not run constructors or property initializers, so a
    ''' deserialized instance keeps this -1 only if the value is actually sent.
    ''' </summary>
    <DataMember()> Public Property UserID As Integer = -1

    <DataMember()> Public Property Links As IList(Of WebLinkDTO) = Nothing

    <DataMember()> Public Property HasCV() As Boolean = False

    <DataMember()> Public Property PersonalWebsite() As String = ""

    <DataMember()> Public Property GoogleScholar() As String = ""

    <DataMember()> Public Property Courses As IList(Of Course) = Nothing

    <DataMember()> Public Property Education() As String = ""

    ''' <summary>
    ''' Starts both lists empty so a constructed instance never has Nothing lists. Deserialized
    ''' instances skip this constructor, so Links or Courses can still be Nothing when absent
    ''' from the message.
    ''' </summary>
    Public Sub New()
        Me.Links = New List(Of WebLinkDTO)
        Me.Courses = New List(Of Course)
    End Sub


End Class  'end of class WebInformationDetail
