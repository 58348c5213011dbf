Namespace GLOBAL_.Profissional

    ''' <summary>The classes of the vocational courses (009's data).</summary>
    Partial Public Class ProfissionalTurmaService

        ''' <summary>The students enrolled in the vocational class (009's MatriculaService.GetAlunosMatriculados), each once.</summary>
        Public Shared Function GetAlunosTurmaMatriculados(idTurma As Integer) As List(Of Integer)
            Return New BriteRix.DAL.MatriculaService().GetAlunosMatriculados(idTurma).Distinct().ToList()
        End Function

    End Class
End Namespace
