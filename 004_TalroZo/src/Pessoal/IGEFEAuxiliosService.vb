Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
    ''' <summary>One-off corrections of the payroll sent to IGeFE.</summary>
    Public Class IGEFEAuxiliosService

        ''' <summary>
        ''' After the deletion of a payslip of the auxiliary overtime run (the additional month that paid the imported
        ''' overtime hours): the hours that payslip's person had processed in its year and month are unpaid again.
        ''' The payslip row is gone, so its person, year and month come from the archive of deleted payslips.
        ''' </summary>
        Public Sub DeleteVencimento_AuxHorasExtras(ByVal IDVencimento As Integer, ByVal LogUtilizadorIP As String)
            Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                       "SELECT TOP 1 " & VencimentosApagado.Columns.Fk_Pessoal & " AS FK, " & VencimentosApagado.Columns.Ano & " AS Ano, " & VencimentosApagado.Columns.Mes & " AS Mes FROM " &
                                       Tables.VencimentosApagado & " WHERE (" & VencimentosApagado.Columns.Fk_Vencimento & " = @V) ORDER BY " & VencimentosApagado.Columns.Pk_VencimentosApagado & " DESC",
                                       SQL.Parameter("V", IDVencimento))
            If T.Rows.Count = 0 Then Exit Sub
            ImportacaoHorasExtraService.ReverterPagamentoDoProcessamento(T.Rows(0).Try("FK", 0), T.Rows(0).Try("Ano", 0), T.Rows(0).Try("Mes", 0), LogUtilizadorIP)
        End Sub

    End Class
End Namespace
