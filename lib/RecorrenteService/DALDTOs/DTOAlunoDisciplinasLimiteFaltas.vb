Namespace DALDTOs
    ''' <summary>
    ''' A student and the subjects in which the student is over the absence limit.
    ''' </summary>
    Public Class DTOAlunoDisciplinasLimiteFaltas
        Public Property FK_Aluno As Integer
        Public Property Lista_Disciplinas As List(Of Integer)

        Public Sub New(ByVal FKAluno As Integer, ByVal ListaDisciplinas As List(Of Integer))
            FK_Aluno = FKAluno
            Lista_Disciplinas = ListaDisciplinas
        End Sub
    End Class
End Namespace
