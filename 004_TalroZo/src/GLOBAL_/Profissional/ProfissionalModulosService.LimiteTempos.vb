Imports BriteRix.DAL

Namespace GLOBAL_.Profissional
    Partial Public Class ProfissionalModulosService

        ''' <summary>
        ''' Whether one more summary fits the module's hours: the numbered summaries already given
        ''' for the module (its distribution) in the shift offers, plus the new one, times the hours
        ''' a summary counts for the class (UtilService's lesson-period formula of the school, or of
        ''' the agrupamento's school with that MISI code), must not pass the module's hours
        ''' (CargaHoraria); a module with no hours set has no limit.
        ''' </summary>
        Public Shared Function ValidaLimiteTemposDadosModulo(idTurma As Integer, idDisciplina As Integer, idModulo As Integer, idComponente As Integer, idEscola As Integer, idsOfertasTurnos As List(Of Integer), CodigoEscolaMISI As String) As Boolean
            Dim modulo As New DistribuicaoModulo(idModulo)
            If modulo.IsNew OrElse modulo.CargaHoraria <= 0 Then Return True
            If idsOfertasTurnos Is Nothing OrElse Not idsOfertasTurnos.Any() Then Return True

            Dim valores = UtilService.ConstroiValorFormulaParaMinutosTempoLectivo(idEscola, CodigoEscolaMISI)
            Dim horasPorSumario As Double = UtilService.DaValorFormulaParaMinutosTempoLectivo(idTurma, valores, 0)
            If horasPorSumario <= 0 Then Return True

            Dim dados As Integer = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema) _
                .Where(ProfessorSumario.Columns.Fk_DistribuicaoModulo).IsEqualTo(idModulo) _
                .And(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .And(ProfessorSumario.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                .And(ProfessorSumario.Columns.Fk_OfertaTurno).In(idsOfertasTurnos) _
                .ExecuteDataSet().Tables(0).Rows.Count

            Return Math.Round((dados + 1) * horasPorSumario, 2) <= modulo.CargaHoraria
        End Function

    End Class
End Namespace
