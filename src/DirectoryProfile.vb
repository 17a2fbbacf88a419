Imports System.Runtime.Serialization
Imports BELNOVIK.Core.DomainModel

''' <summary>
''' domain model for a person in the directory of lab website
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class DirectoryProfile
    Inherits DomainEntity(Of Integer)

    ''' <summary>
    ''' User Id
    ''' </summary>
    <DataMember>
    Public Property UserID As Integer = -1

    ''' <summary>
    ''' Email
    ''' </summary>
    <DataMember>
    Public Property Mail As String = ""

    ''' <summary>
    ''' SSN
    ''' </summary>
    <DataMember>
    Public Property SSN As String = ""

    ''' <summary>
    ''' ID of the person's photo
    ''' </summary>
    <DataMember>
    Public Property photoID As Integer = -1

    ''' <summary>
    ''' Spouse of the person
    ''' </summary>
    <DataMember>
    Public Property Spouse As String = ""

    ''' <summary>
    ''' Weblink of the person
    ''' </summary>
    <DataMember>
    Public Property Webpage As String = ""

    ''' <summary>
    ''' Fax number of contact
    ''' </summary>
    <DataMember>
    Public Property FaxNumber As String = ""

    ''' <summary>
    ''' Show photo status
    ''' </summary>
    <DataMember>
    Public Property ShowPhoto As Boolean = True

    ''' <summary>
    ''' Show email status
    ''' </summary>
    <DataMember>
    Public Property ShowEmail As Boolean = True

    ''' <summary>
    ''' Prevents forgetting to forward UniqueID
    ''' </summary>
    Public Overrides Property UniqueID As Integer
        Get
            ' UniqueID has no storage of its own and returns UserID. The entity key and UserID
            ' are therefore always the same value. A new profile reports -1 as its key until
            ' UserID is set.
            Return UserID
        End Get
        Set(ByVal Value As Integer)
            ' Writing the key overwrites UserID, so setting either property changes both. The
            ' two can never drift apart, whichever one callers assign.
            UserID = Value
        End Set
    End Property
End Class
