Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Namespace Pessoal
''' <summary>The rates the payroll takes from the person's record and the year's tables.</summary>
Partial Public Class UtilVencimentosService

    ''' <summary>
    ''' The person's IRS withholding rate (a fraction) for a monthly taxable amount: none when the person
    ''' is exempt; else the rate of the bracket the amount falls in, in the person's table
    ''' (Pessoal.TabelaOrigemIRS) of the year's IRS tables (TabelaIRS), with the bracket's deduction in
    ''' ParcelaAbater (TaxaDoEscalaoIRS); without a bracket, the rate on the person's record.
    ''' Retroactive pay is taxed at the same bracket's rate.
    ''' </summary>
    Public Shared Function DaTaxaIRSFuncionario(ByVal FKPessoal As Integer, ByVal Retroactivo As Boolean, ByVal Ano As Integer, ByVal Tributavel As Double, Optional ByRef ParcelaAbater As Double = 0) As Double
        Dim P As New InovarDal.DALPESSOAL.Pessoal(FKPessoal)
        If P.IsentoIRS Then Return 0
        Dim NumDep As Integer = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                      "SELECT COUNT(*) AS Total FROM " & Tables.PessoalDescendente & " WHERE (" & PessoalDescendente.Columns.Fk_Pessoal & " = @FKPessoal)",
                                      SQL.Parameter("FKPessoal", FKPessoal)).Rows(0).Try("Total", 0)
        ' A table's rows are typed "T" and its number (the year's copy keeps only those from 2024); the
        ' person's table is 1 when the record holds none, as the person's fiscal data reads it.
        Dim Tabela As Integer = If(P.TabelaOrigemIRS <> 0, P.TabelaOrigemIRS, 1)
        Dim S As String = "SELECT TOP 1 * FROM " & Tables.TabelaIR & " WHERE (" & TabelaIR.Columns.AnoCivil & " = @Ano) AND (" & TabelaIR.Columns.Tipo & " = @Tipo) AND (" & TabelaIR.Columns.LimiteInferior & " <= @Valor) AND (" &
                          TabelaIR.Columns.LimiteSuperior & " >= @Valor OR ISNULL(" & TabelaIR.Columns.LimiteSuperior & ", 0) = 0) ORDER BY " & TabelaIR.Columns.LimiteInferior & " DESC"
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("Ano", Ano), SQL.Parameter("Tipo", "T" & Tabela), SQL.Parameter("Valor", Tributavel))
        If T.Rows.Count > 0 Then Return TaxaDoEscalaoIRS(T.Rows(0), NumDep, Tributavel, ParcelaAbater)
        ' The record keeps a percentage (11.5 for 11.5%); the callers multiply by a fraction.
        Return If(P.Taxairs > 1, P.Taxairs / 100, P.Taxairs)
    End Function

    ''' <summary>
    ''' A TabelaIRS bracket's rate (a fraction) for a number of dependants, and in ParcelaAbater its
    ''' deduction. The tables from July 2023 give a marginal rate (TxMarginalMaxima) and a deduction, fixed
    ''' (ParcelaAbater) or, in the lower brackets, the formula they print with its three figures
    ''' X1 × X2 × (X3 − R), e.g. 13.25% × 2.6 × (1,135.39 − R), plus a deduction per dependant
    ''' (ParcelaAdicionalAbaterDep); the earlier ones a rate by number of dependants (Dep0 to Dep5Mais).
    ''' </summary>
    Friend Shared Function TaxaDoEscalaoIRS(ByVal R As DataRow, ByVal NumDep As Integer, ByVal Tributavel As Double, ByRef ParcelaAbater As Double) As Double
        Dim Taxa As Double = R.Try(Of Double)(If(NumDep >= 5, TabelaIR.Columns.Dep5Mais, "Dep" & NumDep), 0)
        If R.Try(Of Double)(TabelaIR.Columns.TxMarginalMaxima, 0) <> 0 Then Taxa = R.Try(Of Double)(TabelaIR.Columns.TxMarginalMaxima, 0)
        ParcelaAbater = R.Try(Of Double)(TabelaIR.Columns.ParcelaAbater, 0)
        If R.Try(Of Boolean)(TabelaIR.Columns.ParcelaAbaterComFormula, False) Then
            Dim X1 As Double = R.Try(Of Double)(TabelaIR.Columns.ParcelaAbaterX1, 0)
            ParcelaAbater = If(X1 > 1, X1 / 100, X1) * R.Try(Of Double)(TabelaIR.Columns.ParcelaAbaterX2, 0) * (R.Try(Of Double)(TabelaIR.Columns.ParcelaAbaterX3, 0) - Tributavel)
        End If
        ParcelaAbater += R.Try(Of Double)(TabelaIR.Columns.ParcelaAdicionalAbaterDep, 0) * NumDep
        ' The tables keep percentages (11.5 for 11.5%); the callers multiply by a fraction.
        Return If(Taxa > 1, Taxa / 100, Taxa)
    End Function

    ''' <summary>
    ''' The IRS withheld on a monthly taxable amount: the amount times the rate less the deduction, to
    ''' the whole euro below, never below zero (the withholding tables' rule).
    ''' </summary>
    Public Shared Function RetencaoIRS(ByVal Tributavel As Double, ByVal Taxa As Double, ByVal ParcelaAbater As Double) As Double
        Return Math.Max(0, Math.Floor(Math.Round(Tributavel * Taxa - ParcelaAbater, 2)))
    End Function

    ''' <summary>
    ''' The employer's ADSE rate (a fraction): 2.5% of the pay, the rate of the public employer's
    ''' contribution (Decree-Law 118/83 as amended); Angola's schools keep the same rate.
    ''' </summary>
    Public Shared Function DaTaxaADSEEntidadePatronal(ByVal Angola As Boolean, ByVal Ano As Integer, ByVal Mes As Integer) As Double
        Return 0.025
    End Function

    ''' <summary>
    ''' The employer's Social Security rate (as a percentage, as the files' lines hold it) for staff who
    ''' pay their pension to the CGA: the general employer rate, 23.75%.
    ''' </summary>
    Public Shared Function DaTaxaEntidadeSS_FuncDescontamCGA(ByVal Ano As Integer, ByVal Docente As Boolean, ByVal FKPessoal As Integer, ByVal Mes As Integer) As Double
        Return 23.75
    End Function

    ''' <summary>The rubrics the school applies IRS to (all schools' when IDEscola is 0).</summary>
    Public Shared Function DaListaIdsAbonosIRS(ByVal IDEscola As Integer) As List(Of Integer)
        Return DaRubricasQueDescontam(RubricasDescontaDesconto.Columns.Irs, IDEscola)
    End Function

    ''' <summary>The rubrics the school applies the ADSE deduction to.</summary>
    Public Shared Function DaListaIdsAbonosADSE(ByVal IDEscola As Integer) As List(Of Integer)
        Return DaRubricasQueDescontam(RubricasDescontaDesconto.Columns.Adse, IDEscola)
    End Function

End Class
End Namespace
