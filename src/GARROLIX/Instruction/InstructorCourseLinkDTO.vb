Imports System.Collections.ObjectModel

Namespace Global.GARROLIX.Instruction
    ''' <summary>
    ''' The course ids that one person teaches, as they are to be stored.
    ''' </summary>
    Public Class InstructorCourseLinkDTO
        Public ReadOnly UserID As Integer = -1
        Public ReadOnly Courses As IReadOnlyList(Of Integer)

        Public Sub New(ByVal person As IInstructorCourseLink)
            Me.UserID = person.UserID
            Me.Courses = New ReadOnlyCollection(Of Integer)(person.Courses)
        End Sub
    End Class
End Namespace
