Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>The IRS tables' rules for back pay and for a month paid in several payslips.</summary>
Public Class TabelasIRSService

    ''' <summary>
    ''' The IRS on back pay from the June 2023 rules: the tax of the month it refers to with the back pay
    ''' (TributavelComRetroativo) less the tax that month bore without it, both by the year's table; returns the
    ''' rate it comes to, the tax, and whether that month bore no tax at all (its whole tax is then a difference).
    ''' </summary>
    Public Function GetValorIRSParaRetroativoVencimento(ByVal FKPessoal As Integer, ByVal Ano As Integer, ByVal TributavelComRetroativo As Double, ByVal MesVencimento As Integer,
                                                        ByVal MesRetroativo As Integer, ByVal TipoTaxaIRSRetroativo As Integer, ByVal TributavelCalculoIRSRetroativos As Double,
                                                        ByVal Retroativo As Double) As Tuple(Of Double, Double, Boolean)
        Dim Sem As Double = Math.Max(0, TributavelComRetroativo - Retroativo)
        Dim TaxaCom As Double = UtilVencimentosService.DaTaxaIRSFuncionario(FKPessoal, True, Ano, TributavelComRetroativo)
        Dim TaxaSem As Double = UtilVencimentosService.DaTaxaIRSFuncionario(FKPessoal, False, Ano, Sem)
        Dim IRS As Double = Math.Max(0, Math.Floor(TributavelComRetroativo * TaxaCom) - Math.Floor(Sem * TaxaSem))
        Dim SemImposto As Boolean = Sem > 0 AndAlso TaxaSem = 0 AndAlso IRS > 0
        Return Tuple.Create(If(Retroativo = 0, 0, Math.Round(IRS / Retroativo, 4)), IRS, SemImposto)
    End Function

    ''' <summary>
    ''' For a person paid the month in several payslips, the IRS line of this one is set so that the month's IRS
    ''' is the table's on the month's whole taxable pay: that tax less what the other stored payslips withheld.
    ''' </summary>
    Public Sub CheckIRSVencPartidosJaGravados(ByVal Linha As DTOVencimentoDesconto, ByVal Ano As Integer, ByVal Mes As Integer, ByVal DTOV As DTOVencimento)
        If Linha Is Nothing OrElse Linha.DTO_DescIRS Is Nothing OrElse DTOV Is Nothing Then Exit Sub
        Dim PK As Integer = If(DTOV.Vencimentos_DadosFunc IsNot Nothing, DTOV.Vencimentos_DadosFunc.PK_Vencimento, 0)
        Dim V As String = Tables.Vencimento, IR As String = Tables.VencimentosDescontosIR
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT SUM(ISNULL(" & IR & "." & VencimentosDescontosIR.Columns.ValorTributavelCorrenteAno & ", 0)) AS Tributavel, SUM(ISNULL(" & IR & "." & VencimentosDescontosIR.Columns.DescontoCorrenteAno & ", 0)) AS Desconto" &
                                   " FROM " & V & " INNER JOIN " & IR & " ON " & IR & "." & VencimentosDescontosIR.Columns.Fk_Vencimento & " = " & V & "." & Vencimento.Columns.Pk_Vencimento &
                                   " WHERE (" & V & "." & Vencimento.Columns.Fk_Pessoal & " = @FKPessoal) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes) AND (" &
                                   V & "." & Vencimento.Columns.Pk_Vencimento & " <> @PK)",
                                   SQL.Parameter("FKPessoal", DTOV.FK_Pessoal), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("PK", PK))
        Dim OutrosTributavel As Double = T.Rows(0).Try(Of Double)("Tributavel", 0), OutrosDesconto As Double = T.Rows(0).Try(Of Double)("Desconto", 0)
        If OutrosTributavel = 0 AndAlso OutrosDesconto = 0 Then Exit Sub
        Dim Total As Double = OutrosTributavel + Linha.DTO_DescIRS.Tributavel_Ano
        Dim Taxa As Double = UtilVencimentosService.DaTaxaIRSFuncionario(DTOV.FK_Pessoal, False, Ano, Total)
        Dim Desconto As Double = Math.Max(0, Math.Floor(Total * Taxa) - OutrosDesconto)
        Linha.DTO_DescIRS.Taxa_Ano = Taxa
        Linha.DTO_DescIRS.Desconto_Ano = Desconto
        Linha.TaxaIRS_Vencimento = Taxa
        Linha.Valor_Desconto = GLOBAL_.UtilService.Arredonda(Desconto + Linha.DTO_DescIRS.Desconto_AnoAnterior, 2)
    End Sub

End Class
End Namespace
