Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
''' <summary>
''' The pay of schools that pay part of it in a second currency: whether the school does, and the
''' exchange rate it set for a month (VencimentoOutraMoedaConfig).
''' </summary>
Partial Public Class VencimentoMultiMoedaService

    ''' <summary>True when the school set an exchange rate for some month, that is, pays in a second currency.</summary>
    Public Shared Function checkEscolaMultiMoeda() As Boolean
        Dim S As String = "SELECT TOP 1 " & VencimentoOutraMoedaConfig.Columns.Pk_VencimentoOutraMoedaConfig & " FROM " & Tables.VencimentoOutraMoedaConfig &
                          " WHERE (" & VencimentoOutraMoedaConfig.Columns.TaxaCambio & " > 0)"
        Return SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S).Rows.Count > 0
    End Function

    ''' <summary>
    ''' The exchange rate the school set for the month (an additional month reads its month's rate);
    ''' 0 when it set none.
    ''' </summary>
    Public Function GetTaxaCambioMultiMoeda(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As Double
        Dim S As String = "SELECT TOP 1 " & VencimentoOutraMoedaConfig.Columns.TaxaCambio & " FROM " & Tables.VencimentoOutraMoedaConfig &
                          " WHERE (" & VencimentoOutraMoedaConfig.Columns.Fk_Escola & " = @IDEscola) AND (" & VencimentoOutraMoedaConfig.Columns.Ano & " = @Ano) AND (" &
                          VencimentoOutraMoedaConfig.Columns.Mes & " = @Mes)"
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano),
                                   SQL.Parameter("Mes", UtilVencimentosService.GetMesNormalDoMesAdicional(Mes)))
        If T.Rows.Count = 0 Then Return 0
        Return T.Rows(0).Try(Of Double)(VencimentoOutraMoedaConfig.Columns.TaxaCambio, 0)
    End Function

End Class
End Namespace
