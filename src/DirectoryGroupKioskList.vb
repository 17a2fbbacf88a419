' Kiosk group that carries its members as lightweight list entries; the member list starts empty
' and can only be replaced from inside the class.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class DirectoryGroupKioskList
    Inherits DirectoryGroupKioskBase

    Private m_people As IList(Of DirectoryPersonKioskList) = New List(Of DirectoryPersonKioskList)

    <DataMember()> _
    Public Property People As IList(Of DirectoryPersonKioskList)
        Get
            Return m_people
        End Get
        Private Set(p As IList(Of DirectoryPersonKioskList))
            m_people = p
        End Set
    End Property

End Class
