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
    ''' is exempt; else the rate of the year's IRS table (TabelaIRS) bracket the amount falls in, in the
    ''' column of the person's number of dependants; without a bracket, the rate on the person's record.
    ''' Retroactive pay is taxed at the same bracket's rate.
    ''' </summary>
    Public Shared Function DaTaxaIRSFuncionario(ByVal FKPessoal As Integer, ByVal Retroactivo As Boolean, ByVal Ano As Integer, ByVal Tributavel As Double) As Double
        Dim P As New InovarDal.DALPESSOAL.Pessoal(FKPessoal)
        If P.IsentoIRS Then Return 0
        Dim NumDep As Integer = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                      "SELECT COUNT(*) AS Total FROM " & Tables.PessoalDescendente & " WHERE (" & PessoalDescendente.Columns.Fk_Pessoal & " = @FKPessoal)",
                                      SQL.Parameter("FKPessoal", FKPessoal)).Rows(0).Try("Total", 0)
        Dim S As String = "SELECT TOP 1 * FROM " & Tables.TabelaIR & " WHERE (" & TabelaIR.Columns.AnoCivil & " = @Ano) AND (" & TabelaIR.Columns.LimiteInferior & " <= @Valor) AND (" &
                          TabelaIR.Columns.LimiteSuperior & " >= @Valor OR ISNULL(" & TabelaIR.Columns.LimiteSuperior & ", 0) = 0) ORDER BY " & TabelaIR.Columns.LimiteInferior & " DESC"
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("Ano", Ano), SQL.Parameter("Valor", Tributavel))
        Dim Taxa As Double
        If T.Rows.Count = 0 Then
            Taxa = P.Taxairs
        Else
            Dim Coluna As String = If(NumDep >= 5, TabelaIR.Columns.Dep5Mais, "Dep" & NumDep)
            Taxa = T.Rows(0).Try(Of Double)(Coluna, 0)
        End If
        ' The tables and the record keep percentages (11.5 for 11.5%); the callers multiply by a fraction.
        Return If(Taxa > 1, Taxa / 100, Taxa)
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
