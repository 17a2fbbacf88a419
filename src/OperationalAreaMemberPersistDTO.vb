Imports System.Runtime.Serialization

<DataContract()>
Public Class OperationalAreaMemberPersistDTO
    ''' <summary>
    ''' Starts at -1 only when built in code, since DataContractSerializer skips initializers.
    ''' </summary>
    <DataMember()>
    Public Property opAreaID As Int16 = -1
    ''' <summary>
    ''' Starts as an empty string rather than Nothing.
    ''' </summary>
    <DataMember()>
    Public Property responsibilities As String = ""
End Class
