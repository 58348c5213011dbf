Imports System.Globalization
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports TalroZo.DALDTOs

Namespace Pessoal
    Partial Public Class PessoalService

        ''' <summary>
        ''' Whether the person has a Social Security deduction (TipoDesconto 12) that still applies on
        ''' DataRef ("dd-MM-yyyy"): one with no time limit or a limit on or after that day, as
        ''' UtilVencimentosService.DaValorDoDescontoFuncionario counts them. With DataRef "" any such
        ''' deduction counts.
        ''' </summary>
        Public Function VerificaPessoaTemDescontoSS(ByVal PKPessoal As Integer, ByVal DataRef As String) As Boolean
            Return PessoaTemDescontoDoTipo(PKPessoal, DTOVencimentoDesconto.eTipoDesconto.SeguracaSocial, DataRef)
        End Function

        ''' <summary>Whether the person has a CGA deduction (TipoDesconto 4).</summary>
        Public Function VerificaPessoaTemDescontoCGA(ByVal PKPessoal As Integer) As Boolean
            Return PessoaTemDescontoDoTipo(PKPessoal, DTOVencimentoDesconto.eTipoDesconto.CGA, "")
        End Function

        Private Function PessoaTemDescontoDoTipo(ByVal PKPessoal As Integer, ByVal TipoDesconto As Integer, ByVal DataRef As String) As Boolean
            Dim S As String = "SELECT COUNT(*) AS Total FROM " & Tables.PessoalDesconto & " INNER JOIN " & Tables.Desconto & " ON " &
                              PessoalDesconto.Fk_DescontoColumn.QualifiedName & " = " & Desconto.Pk_DescontoColumn.QualifiedName & " " &
                              "WHERE (" & PessoalDesconto.Fk_PessoalColumn.QualifiedName & " = @PKPessoal) AND (" & Desconto.TipoDescontoColumn.QualifiedName & " = @Tipo)"
            Dim Parametros As New List(Of SqlClient.SqlParameter) From {SQL.Parameter("PKPessoal", PKPessoal), SQL.Parameter("Tipo", TipoDesconto)}
            If Not String.IsNullOrWhiteSpace(DataRef) Then
                S &= " AND ((" & PessoalDesconto.DataLimiteColumn.QualifiedName & " IS NULL) OR (" & PessoalDesconto.DataLimiteColumn.QualifiedName & " >= @Dia))"
                Parametros.Add(SQL.Parameter("Dia", Date.ParseExact(DataRef.Trim(), "dd-MM-yyyy", CultureInfo.InvariantCulture)))
            End If
            Dim T As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, S, Parametros.ToArray())
            Return T.Rows.Count > 0 AndAlso CInt(T.Rows(0)("Total")) > 0
        End Function

    End Class
End Namespace
