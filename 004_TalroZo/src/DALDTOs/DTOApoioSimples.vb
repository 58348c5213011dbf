Namespace DALDTOs
    ''' <summary>A student's support file in short: teacher, subject, group and its dates (as GetFichasApoioAluno selects them).</summary>
    Public Class DTOApoioSimples
        Public Property Fk_ProfessorApoio As Integer
        Public Property Fk_Disciplina As Integer
        Public Property Grupo As String
        Public Property IniciadoEm As Date?
        Public Property TerminadoEm As Date?
    End Class
End Namespace
