Imports System.Runtime.Serialization

Namespace Global.GARROLIX.Instruction
    ''' <summary>
    ''' A course as a row of Instruction.courses.
    ''' </summary>
    <DataContract()> Public Class Course
        <DataMember()> Public Property CourseID As Integer = -1
        <DataMember()> Public Property Title As String = ""
    End Class
End Namespace
