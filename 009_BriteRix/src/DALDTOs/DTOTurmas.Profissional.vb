Namespace DALDTOs
    Partial Public Class DTOTurmas

        ''' <summary>The class's school year (Turma.Fk_Ano) and the course of its matrix (TurmaService.DaListaTurmasDisponiveis with AnoCurricular123).</summary>
        Public Property _FKAnoTurma As Integer
        Public Property _FKCurso As Integer

    End Class
End Namespace
