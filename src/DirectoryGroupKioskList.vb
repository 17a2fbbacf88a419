Imports System.Runtime.Serialization

<DataContract()> _
Public Class DirectoryGroupKioskList
    Inherits DirectoryGroupKioskBase

    ''' <summary>
    ''' Created with the object, so People is never Nothing on a new instance.
    ''' </summary>
    Private m_people As IList(Of DirectoryPersonKioskList) = New List(Of DirectoryPersonKioskList)

    <DataMember()> _
    Public Property People As IList(Of DirectoryPersonKioskList)
        Get
            Return m_people
        End Get
        Private Set(p As IList(Of DirectoryPersonKioskList))
            ' Assigning People always throws; fill the list the getter returns instead.
            Throw New NotImplementedException()
        End Set
    End Property

End Class
