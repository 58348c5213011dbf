Imports MilaLia.Core
Imports MilaLia.Core.Shared

Namespace EnsinoBasico
    ''' <summary>
    ''' Links lesson summaries to the planned contents they cover (D_SumarioPlanificacao: FK_Sumario,
    ''' FK_PlanificacaoConteudos, Peso), the rows TrackingService sums per planned content.
    ''' </summary>
    Public Class PlanificacaoParaSumarioService

        ''' <summary>
        ''' Replaces the links of one summary with the given planned contents, one row each. The
        ''' class and shift are those of the summary, which the link rows reach through FK_Sumario.
        ''' </summary>
        Public Shared Sub SavePlanificacao(lPlanificacoes As List(Of PlanificacaoParaSumario), pkSumario As Integer, fkTurma As Integer, fkOfertaTurno As Integer, u As String, ip As String)
            If pkSumario <= 0 OrElse lPlanificacoes Is Nothing Then Exit Sub
            SQL.X(BdItem.Planificacao, "DELETE FROM D_SumarioPlanificacao WHERE FK_Sumario = @FK_Sumario", SQL.Parameter("FK_Sumario", pkSumario))
            For Each p In lPlanificacoes
                SQL.X(BdItem.Planificacao, "INSERT INTO D_SumarioPlanificacao (FK_Sumario, FK_PlanificacaoConteudos, Peso) VALUES (@FK_Sumario, @FK_PlanificacaoConteudos, @Peso)",
                      SQL.Parameter("FK_Sumario", pkSumario),
                      SQL.Parameter("FK_PlanificacaoConteudos", p.FK_PlanificacaoConteudos),
                      SQL.Parameter("Peso", p.Peso))
            Next
        End Sub

    End Class
End Namespace
