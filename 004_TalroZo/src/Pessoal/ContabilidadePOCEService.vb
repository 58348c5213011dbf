Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
    ''' <summary>What the payroll reads of the school's POC-E accounting for the IGeFE fund requests.</summary>
    Public Class ContabilidadePOCEService

        ''' <summary>The totals of a payroll fund request as the accounting receives them: gross, deductions and net.</summary>
        Public Class DtoIGEFETotaisReqFundosPessoal
            Public Property _Iliquido As Double
            Public Property _Descontos As Double
            Public Property _Liquido As Double

            Public Sub New(Iliquido As Double, Descontos As Double, Liquido As Double)
                _Iliquido = Iliquido
                _Descontos = Descontos
                _Liquido = Liquido
            End Sub
        End Class

        ''' <summary>
        ''' The gross, deductions and net of the month's payslips of the funding source (the month and its additional
        ''' months, Mes, 2Mes, 3Mes, 4Mes, as the IGeFE files count them): the accounting books the payroll's fund
        ''' request with the payslips' totals.
        ''' </summary>
        Public Function GetTotaisLiqDesc_ReqFundos_Pessoal_IGEFE(Ano As Integer, Mes As Integer, FonteFinanciamento As Integer) As DtoIGEFETotaisReqFundosPessoal
            Dim Meses As Integer() = {Mes, CInt("2" & Mes), CInt("3" & Mes), CInt("4" & Mes)}
            Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                       "SELECT ISNULL(SUM(" & Vencimento.Columns.TotalAbonos & "), 0) AS Iliquido, ISNULL(SUM(" & Vencimento.Columns.TotalDescontos & "), 0) AS Descontos, ISNULL(SUM(" &
                                       Vencimento.Columns.TotalReceber & "), 0) AS Liquido FROM " & Tables.Vencimento & " WHERE (" & Vencimento.Columns.Ano & " = @Ano) AND (" &
                                       Vencimento.Columns.FonteFinanciamento & " = @FF) AND (" & Vencimento.Columns.Mes & " IN (@M1, @M2, @M3, @M4))",
                                       SQL.Parameter("Ano", Ano), SQL.Parameter("FF", FonteFinanciamento), SQL.Parameter("M1", Meses(0)), SQL.Parameter("M2", Meses(1)),
                                       SQL.Parameter("M3", Meses(2)), SQL.Parameter("M4", Meses(3)))
            Dim R As DataRow = T.Rows(0)
            Return New DtoIGEFETotaisReqFundosPessoal(Math.Round(R.Try(Of Double)("Iliquido", 0), 2), Math.Round(R.Try(Of Double)("Descontos", 0), 2), Math.Round(R.Try(Of Double)("Liquido", 0), 2))
        End Function

    End Class
End Namespace
