' A serializable US state record keyed by an Int32 id, carrying name, abbreviation, country,
' status, notes and several federal and census classification codes. The inherited UniqueID reads
' and writes id, so both refer to one value.
Imports System.Runtime.Serialization

Imports BELNOVIK.Core.DomainModel

Namespace DTO
<DataContract()> _
Public Class USStateDTO
   Inherits DomainEntity(Of Int32)

#Region "Constructors"

   ''' <summary>
   ''' id and sort start at -1 and every string at an empty string; these values apply only when an
   ''' instance is created in code, not when it is deserialized.
   ''' </summary>
   Public Sub New()
      id = -1
      name = ""
      abbreviation = ""
      country = ""
      type = ""
      sort = -1
      status = ""
      occupied = ""
      notes = ""
      fips_state = ""
      assoc_press = ""
      standard_federal_region = ""
      census_region = ""
      census_region_name = ""
      census_division = ""
      census_division_name = ""
      circuit_court = ""
   End Sub

#End Region

#Region "Properties"

   Public Overrides Property UniqueID As Integer
      Get
         Return id
      End Get
      Set(ByVal value As Integer)
         id = value
      End Set
   End Property

   <DataMember()> _
   Public Property id As Int32

   <DataMember()> _
   Public Property name As String

   ''' <summary>
   ''' Properties without an access modifier are still Public, the default for a VB class property,
   ''' so they serialize and bind like id and name.
   ''' </summary>
   <DataMember()> _
   Property abbreviation As String

   <DataMember()> _
   Property country As String

   <DataMember()> _
   Property type As String

   <DataMember()> _
   Property sort As Int32

   <DataMember()> _
   Property status As String

   <DataMember()> _
   Property occupied As String

   <DataMember()> _
   Property notes As String

   <DataMember()> _
   Property fips_state As String

   <DataMember()> _
   Property assoc_press As String

   <DataMember()> _
   Property standard_federal_region As String

   <DataMember()> _
   Property census_region As String

   <DataMember()> _
   Property census_region_name As String

   <DataMember()> _
   Property census_division As String

   <DataMember()> _
   Property census_division_name As String

   <DataMember()> _
   Property circuit_court As String

#End Region

End Class
End Namespace
