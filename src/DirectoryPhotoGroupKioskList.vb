' Kiosk group whose members are photo entries; the member list is created empty and its setter is
' private, so callers add to it.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class DirectoryPhotoGroupKioskList
    Inherits DirectoryGroupKioskBase

    Private m_people As IList(Of DirectoryPersonKioskPhoto) = New List(Of DirectoryPersonKioskPhoto)

    <DataMember()> _
    Public Property People As IList(Of DirectoryPersonKioskPhoto)
        Get
            Return m_people
        End Get
        Private Set(p As IList(Of DirectoryPersonKioskPhoto))
            m_people = p
        End Set
    End Property

End Class
