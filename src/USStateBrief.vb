''' <summary>
''' Serializable brief of a US state that plugs into a domain-entity base keyed by Integer.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class USStateBrief
    Inherits BELNOVIK.Core.DomainModel.DomainEntity(Of Integer)
    <Runtime.Serialization.DataMember()>
    Public Property id As Integer = -1
    <Runtime.Serialization.DataMember()>
    Public Property name As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property abbreviation As String = ""
    <Runtime.Serialization.DataMember()>
    Public Property fips_state As String = ""
    ''' <summary>
    ''' Reads and writes id directly, so UniqueID and id are always the same value.
    ''' </summary>
    Public Overrides Property UniqueID As Integer
        Get
            Return id
        End Get
        Set(value As Integer)
            id = value
        End Set
    End Property
End Class
