' A serializable directory address type keyed by a 16-bit ID; the inherited UniqueID is mapped
' onto AddressTypeID, so both names share one value.
Imports System.Runtime.Serialization

Imports BELNOVIK.Core.DomainModel

Namespace DTO
<DataContract()> _
Public Class DirectoryAddressTypeDTO
    Inherits DomainEntity(Of Int16)

    ''' <summary>
    ''' These defaults apply only to objects built in code; DataContractSerializer skips
    ''' constructors, so a deserialized instance missing these members keeps Nothing, False and 0.
    ''' </summary>
    Public Sub New()
        Description = ""
        IsActive = True
        SortIndex = 0
    End Sub

    <DataMember()> _
    Public Property AddressTypeID() As Int16

    <DataMember()> _
    Public Property Description() As String

    <DataMember()> _
    Public Property IsActive() As Boolean

    <DataMember()> _
    Public Property SortIndex() As Int16

    'Overrridden for interface
    '----------------------------------------------------------
    Public Overrides Property UniqueID() As Short
        Get
            Return AddressTypeID
        End Get
        Set(ByVal value As Short)
            AddressTypeID = value
        End Set
    End Property

End Class
End Namespace
