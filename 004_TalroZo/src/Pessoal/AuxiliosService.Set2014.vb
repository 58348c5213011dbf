Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
    Partial Public Class AuxiliosService

        ''' <summary>
        ''' One payslip's totals for the September 2014 back-pay, each with its retroactive part: base pay
        ''' (VencimentosBase; its retroactive months summed as VencimentosServiceNew2 sums them: forecast + months +
        ''' days + timetable change + remuneration-position change, the fixed value added or taken by its sign),
        ''' sick leave (the values of the days at 0% and 90%), holiday and Christmas subsidies (their retroactive
        ''' totals RF and RN apart), supplements and gratifications (no retroactive column: 0). Nothing when the
        ''' payslip does not exist. The back-pay counts as applied when the payslip already carries a retroactive.
        ''' </summary>
        Public Function GetVencimentoSetembro2014_Retroativos(ByVal IDEscola As Integer, ByVal FKPessoal As Integer, ByVal NumProc As Integer, ByVal PKVencimento As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As DTOPessoalAuxiliosVencimentoSet2014
            Dim V As New Vencimento(PKVencimento)
            If V.IsNew Then Return Nothing
            Dim Cn As String = SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal
            Dim Um = Function(Texto As String) As DataRow
                         Dim T As DataTable = SQL.Q(Cn, Texto, SQL.Parameter("V", PKVencimento))
                         Return T.Rows(0)
                     End Function

            Dim Base As DataRow = Um("SELECT ISNULL(SUM(ValorProcessar), 0) AS Total, " &
                                     "ISNULL((SELECT SUM(ISNULL(r.PrevistoTotal, 0) + ISNULL(r.ValorMesesR, 0) + ISNULL(r.ValorDiasR, 0) + ISNULL(r.TotalAlteracaoHorario, 0) + ISNULL(r.ValorAltPosicionamentoRemun, 0) + " &
                                     "CASE WHEN ISNULL(r.SinalPositivo, 0) <> 0 THEN ISNULL(r.ValorFixo, 0) ELSE -ISNULL(r.ValorFixo, 0) END) FROM VencimentosBaseRetroactivos r INNER JOIN VencimentosBase b2 ON b2.PK_VencimentoBase = r.FK_VencimentoBase " &
                                     "WHERE b2.FK_Vencimento = @V), 0) AS Retro FROM VencimentosBase WHERE (FK_Vencimento = @V)")
            Dim Doenca As DataRow = Um("SELECT ISNULL(SUM(ISNULL(ValorDiasZeroPerc, 0) + ISNULL(ValorDiasNoventaPerc, 0)), 0) AS Total FROM VencimentosDoenca WHERE (FK_Vencimento = @V)")
            Dim SFN As DataRow = Um("SELECT ISNULL(SUM(ISNULL(TotalF, 0) + ISNULL(TotalN, 0)), 0) AS Total, ISNULL(SUM(ISNULL(TotalRF, 0) + ISNULL(TotalRN, 0)), 0) AS Retro FROM VencimentosSubFeriasNatal WHERE (FK_Vencimento = @V)")
            Dim Supl As DataRow = Um("SELECT ISNULL(SUM(Valor), 0) AS Total FROM VencimentosSuplementos WHERE (FK_Vencimento = @V)")
            Dim Grat As DataRow = Um("SELECT ISNULL(SUM(Valor), 0) AS Total FROM VencimentosGratificacoes WHERE (FK_Vencimento = @V)")

            Dim RetroBase As Double = Math.Round(Base.Try(Of Double)("Retro", 0), 2)
            Dim RetroSFN As Double = Math.Round(SFN.Try(Of Double)("Retro", 0), 2)
            Return New DTOPessoalAuxiliosVencimentoSet2014(FKPessoal, NumProc, V.Nome, V.FonteFinanciamento,
                                                           Math.Round(Base.Try(Of Double)("Total", 0), 2), RetroBase,
                                                           Math.Round(Doenca.Try(Of Double)("Total", 0), 2), 0,
                                                           Math.Round(SFN.Try(Of Double)("Total", 0), 2), RetroSFN,
                                                           Math.Round(Supl.Try(Of Double)("Total", 0), 2), 0,
                                                           Math.Round(Grat.Try(Of Double)("Total", 0), 2), 0,
                                                           RetroBase <> 0 OrElse RetroSFN <> 0)
        End Function

    End Class
End Namespace
