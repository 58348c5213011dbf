Imports InovarDal
Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
    Partial Public Class TurmaService

        ''' <summary>How many students of each class pass its year by their secondary record, by class (the classes given as records).</summary>
        Public Function DaNumeroAlunosTransitantesPelaHabilitacaoEmTurmas(turmas As IEnumerable(Of Turma)) As Dictionary(Of Integer, Integer)
            Return DaNumeroAlunosTransitantesPelaHabilitacaoEmTurmas(turmas.Select(Function(t) t.Pk_Turma))
        End Function

    End Class
End Namespace
