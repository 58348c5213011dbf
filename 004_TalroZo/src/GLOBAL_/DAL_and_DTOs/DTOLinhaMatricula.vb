Namespace GLOBAL_.DAL_and_DTOs

    ''' <summary>A vocational student's subject enrolment line (M_LinhaMatricula).</summary>
    Public Class DTOLinhaMatricula

        ''' <summary>
        ''' The situations of a subject enrolment (M_LinhaMatricula.FK_SituacaoMatricula); 1 is the
        ''' one whose module situation then counts, as MapaGestaoTurmaProfissional tests it.
        ''' </summary>
        Public Enum TodasSituacoesDisciplina
            Aprovado = 1
        End Enum

    End Class

    ''' <summary>A vocational student's module enrolment line (M_LinhaMatriculaModulo).</summary>
    Public Class DTOLinhaMatriculaModulo

        ''' <summary>
        ''' The situations of a module enrolment (M_LinhaMatriculaModulo.FK_SituacaoModulo): 1 concluded,
        ''' as MapaGestaoTurmaProfissional reads a missing one.
        ''' </summary>
        Public Enum TodasSituacoes
            Concluido = 1
        End Enum

    End Class

End Namespace
