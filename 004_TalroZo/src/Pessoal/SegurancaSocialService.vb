Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace Pessoal
''' <summary>
''' The school's monthly Social Security file (FicheiroSS with its FicheiroSSValores lines) and the
''' Social Security deductions of the month's payslips.
''' </summary>
Partial Public Class SegurancaSocialService

    ''' <summary>The school's Social Security file of the month; 0 when it was not made.</summary>
    Public Function DaIDFicheiroSS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As Integer
        Dim DS As DataSet = DB.Select(Ficheiross.Columns.Pk_FicheiroSS).From(Ficheiross.Schema) _
            .Where(Ficheiross.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(Ficheiross.Columns.Ano).IsEqualTo(Ano) _
            .And(Ficheiross.Columns.Mes).IsEqualTo(Mes) _
            .ExecuteDataSet()
        If DS.Tables(0).Rows.Count = 0 Then Return 0
        Return DataRows.Try(DS.Tables(0).Rows(0), Ficheiross.Columns.Pk_FicheiroSS, 0)
    End Function

    ''' <summary>Deletes a Social Security file, its lines first, so that the next one is worked out again.</summary>
    Public Sub ApagaFicheiroSS(ByVal IDFicheiroSS As Integer, ByVal Utilizador As String)
        If IDFicheiroSS = 0 Then Exit Sub
        FicheiroSSValore.Delete(FicheiroSSValore.Columns.Fk_FicheiroSS, IDFicheiroSS)
        Ficheiross.Delete(IDFicheiroSS)
    End Sub

    ''' <summary>
    ''' The sum of the Social Security deduction (IDDescontoSS) in the school's payslips of the month
    ''' paid from the funding source FF.
    ''' </summary>
    Public Function DaValorTotalDescontosSS(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal IDDescontoSS As Integer) As Double
        Dim S As String = "SELECT SUM(" & VencimentosDesconto.ValorColumn.QualifiedName & ") AS Total FROM " & Tables.VencimentosDesconto & " INNER JOIN " & Tables.Vencimento &
                          " ON " & VencimentosDesconto.Fk_VencimentoColumn.QualifiedName & " = " & Vencimento.Pk_VencimentoColumn.QualifiedName &
                          " WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" &
                          Vencimento.MesColumn.QualifiedName & " = @Mes) AND (" & Vencimento.FonteFinanciamentoColumn.QualifiedName & " = @FF) AND (" &
                          VencimentosDesconto.Fk_DescontoColumn.QualifiedName & " = @IDDesconto)"
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano),
                                   SQL.Parameter("Mes", Mes), SQL.Parameter("FF", FF), SQL.Parameter("IDDesconto", IDDescontoSS))
        Return GLOBAL_.UtilService.Arredonda(T.Rows(0).Try(Of Double)("Total", 0), 2)
    End Function

End Class
End Namespace
