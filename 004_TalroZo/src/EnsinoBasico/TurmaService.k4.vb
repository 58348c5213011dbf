Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    Partial Public Class TurmaService

        ''' <summary>How many students of each class pass its year by their secondary record, by class.</summary>
        Public Function DaNumeroAlunosTransitantesPelaHabilitacaoEmTurmas(turmas As IEnumerable(Of Turma)) As Dictionary(Of Integer, Integer)
            Dim res As New Dictionary(Of Integer, Integer)
            For Each t In turmas
                res(t.Pk_Turma) = DaMatriculasTransitantesPelaHabilitacaoDaTurma(t.Pk_Turma).Select(Function(x) x.Item2).Distinct().Count()
            Next
            Return res
        End Function

    End Class
End Namespace
