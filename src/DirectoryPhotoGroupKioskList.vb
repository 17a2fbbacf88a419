Imports System.Runtime.Serialization

<DataContract()> _
Public Class DirectoryPhotoGroupKioskList
    Inherits DirectoryGroupKioskBase

    ''' <summary>
    ''' Created with the object, so People is never Nothing on a new instance.
    ''' </summary>
    Private m_people As IList(Of DirectoryPersonKioskPhoto) = New List(Of DirectoryPersonKioskPhoto)

    <DataMember()> _
    Public Property People As IList(Of DirectoryPersonKioskPhoto)
        Get
            Return m_people
        End Get
        Private Set(p As IList(Of DirectoryPersonKioskPhoto))
            ' Assigning People always throws; fill the list the getter returns instead.
            Throw New NotImplementedException()
        End Set
    End Property

End Class
