Namespace IOStudentInovar
    ''' <summary>
    ''' A student as another school exported it for transfer (DTOStudentToImport.StudentToImport).
    ''' </summary>
    Public Class StudentToExport
    End Class
End Namespace
