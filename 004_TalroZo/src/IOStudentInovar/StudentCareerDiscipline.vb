Namespace IOStudentInovar
    ''' <summary>
    ''' A subject of a student's school career as imported from another school (DTOPercursoEscolarAluno.PercursoImportado).
    ''' </summary>
    Public Class StudentCareerDiscipline
    End Class
End Namespace
