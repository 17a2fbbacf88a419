Imports System.Runtime.Serialization

Namespace DTO
''' <summary>
''' View of the directory address
''' </summary>
<DataContract()> _
Public Class DirectoryAddressPersistDTO

    ''' <summary>
    ''' The initializers give -1 for the ID and empty strings elsewhere only when the object is
    ''' built with New. DataContractSerializer skips constructors when it deserializes, so a member
    ''' missing from the payload comes back as 0 or Nothing.
    ''' </summary>
    <DataMember()> _
    Public Property addressID() As Integer = -1
    <DataMember()> _
    Public Property addressLine1() As String = ""
    <DataMember()> _
    Public Property addressLine2() As String = ""
    <DataMember()> _
    Public Property addressLine3() As String = ""
    ''' <summary>
    ''' The address type is a Short, so the matching serialized value must fit in 16 bits.
    ''' </summary>
    <DataMember()> _
    Public Property addressTypeID() As Short = 0
    <DataMember()> _
    Public Property city() As String = ""
    <DataMember()> _
    Public Property country() As String = ""
    <DataMember()> _
    Public Property postalCode() As String = ""
    <DataMember()> _
    Public Property state() As String = ""
End Class
End Namespace
