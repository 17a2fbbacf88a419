Imports System.Runtime.Serialization

<DataContract()> _
Public Class FileUploadDTO
    Inherits BELNOVIK.Core.DomainModel.DomainEntity(Of Integer)

    <DataMember()> _
    Public Property FileName() As String
    <DataMember()> _
    Public Property MIMEType() As String
    ''' <summary>
    ''' Data has no DataMember attribute, so the raw bytes are not serialized; only FileSize reports
    ''' their length.
    ''' </summary>
    Public Property Data() As Byte()
    <DataMember()> _
    Public Overrides Property UniqueID() As Integer

    <DataMember()> _
    Public Property Extension() As String
        Get
            ' The test is > 0 rather than >= 0, so a name that starts with its only dot, such as
            ' ".config", returns "". "report.final.pdf" gives ".pdf", including the dot.
            If FileName.LastIndexOf(".") > 0 Then
                Return FileName.Substring(FileName.LastIndexOf("."), FileName.Length - FileName.LastIndexOf("."))
            End If
            Return ""
        End Get
        Private Set(value As String)
            ' The setter is private and throws. The value is always derived from FileName, and the
            ' setter exists only so the property can be a serializable data member.
            Throw New NotImplementedException()
        End Set
    End Property

    <DataMember()> _
    Public Property FileSize() As Integer
        Get
            ' When no bytes are loaded the size is 0, so reading it before Data is set does not
            ' throw.
            If Me.Data Is Nothing Then
                Return 0
            End If
            Return Me.Data.Length
        End Get
        Private Set(value As Integer)
            Throw New NotImplementedException()
        End Set
    End Property

    ''' <summary>
    ''' FileName is set to "" so that Extension can call string methods on it before any name is
    ''' assigned.
    ''' </summary>
    Public Sub New()
        FileName = ""
        MIMEType = ""
        Data = Nothing
    End Sub

End Class
