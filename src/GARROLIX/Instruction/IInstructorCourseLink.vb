Imports GARROLIX.Identity
Namespace Global.GARROLIX.Instruction
    ''' <summary>
    ''' A person who teaches, with the ids of the courses that the person teaches.
    ''' </summary>
    Public Interface IInstructorCourseLink
        Inherits IIdentityPerson
        Property Courses() As IList(Of Integer)
    End Interface
End Namespace
