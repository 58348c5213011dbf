Namespace SubProfessoresDisciplinas
    ''' <summary>
    ''' A subject of the class and the teachers who teach it.
    ''' </summary>
    Public Class DisciplinaProfessor
        Public Property Disciplina As String
        Public Property Professor As String
    End Class
End Namespace
