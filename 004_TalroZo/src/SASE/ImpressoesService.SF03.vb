Namespace SASE
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The SF03 table of an economic year: one row per balance heading (Tipos.DiscriminacaoSaldos, whose values
        ''' match the analysis' types) with its description as Rubrica and the final balance of the year's December
        ''' analysis as Saldo.
        ''' </summary>
        Public Function PreencheTabelaSF03(ByVal AnoEconomico As Integer, ByVal IDEscola As Integer) As DataTable
            Dim dt As New DataTable
            dt.Columns.Add("Tipo", GetType(Integer))
            dt.Columns.Add("Rubrica", GetType(String))
            dt.Columns.Add("Saldo", GetType(Double))
            Dim analise = New AnaliseFinanceiraService().GetAnaliseFinaceiraByMesAnoEconomico(12, AnoEconomico, IDEscola)
            For Each kv In MilaLia.Core.Extensions.Enums.AsDictionary(Of Tipos.DiscriminacaoSaldos)().OrderBy(Function(x) x.Key)
                Dim saldo As Double = If(analise.AnaliseFinanceiraGlobal.ContainsKey(kv.Key), analise.AnaliseFinanceiraGlobal(kv.Key).SaldoFinal, 0)
                dt.Rows.Add(kv.Key, kv.Value, Math.Round(saldo, 2))
            Next
            Return dt
        End Function

    End Class
End Namespace
