''' <summary>
''' Class for defining global directory constants.
''' </summary>
Public MustInherit Class DirectoryConstants

    Public Shared ReadOnly TOTAL_OFFICE_ADDR As Short = 2
    Public Shared ReadOnly TOTAL_OFFICE_PHONE As Short = 2
    Public Shared ReadOnly TOTAL_AFFILIATIONS As Short = 5

End Class
