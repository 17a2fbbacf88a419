' A serializable phone number record holds an ID, a type ID and the number text, and both IDs
' default to -1.
Imports System.Runtime.Serialization

<DataContract()>
Public Class DirectoryPhonePersistDTO
    <DataMember()>
    Public Property phoneNumberID As Integer = -1
    <DataMember()>
    Public Property phoneNumberTypeID As Short = -1
    <DataMember()>
    Public Property number As String = ""
End Class
