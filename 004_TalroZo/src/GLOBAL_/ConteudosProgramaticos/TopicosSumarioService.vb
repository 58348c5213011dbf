Imports MilaLia.Core
Imports MilaLia.Core.Shared

Namespace GLOBAL_.ConteudosProgramaticos
    ''' <summary>
    ''' The planned contents a lesson summary covers (D_SumarioPlanificacao, where
    ''' PlanificacaoParaSumarioService writes them).
    ''' </summary>
    Public Class TopicosSumarioService
        Public Shared Function GetIdsPlanificacaoSumario(idSumario As Integer) As IEnumerable(Of Integer)
            Dim dt As DataTable = SQL.Q(BdItem.Planificacao, "SELECT FK_PlanificacaoConteudos FROM D_SumarioPlanificacao WHERE FK_Sumario = @FK_Sumario", SQL.Parameter("FK_Sumario", idSumario))
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("FK_PlanificacaoConteudos"))).Distinct().ToList()
        End Function
    End Class
End Namespace
