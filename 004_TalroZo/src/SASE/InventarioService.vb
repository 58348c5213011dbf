Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsSASE

Namespace SASE

    ''' <summary>
    ''' The SASE stock of products (AuxiliosServiceNew compares a product's internal cost with SIGE's price).
    ''' </summary>
    Public Class InventarioService

        ''' <summary>
        ''' A product's final situation: its name and its unit cost, the average of its purchase prices
        ''' without VAT weighted by the quantities that came in (S_ProdutoEntrada of the product's charge
        ''' lines, S_EncargoProduto); 0 when nothing came in. Rests on the caller, which reads Nome_Produto
        ''' and Preco_Unitario, and on the SASE stock tables. The other arguments (warehouse, -1 for all;
        ''' sector; quarter; product configuration; aid kind; the flags and the two lists its one caller
        ''' passes as False and Nothing; UsaContabilidade) narrow no column these tables hold and are kept
        ''' for the caller.
        ''' </summary>
        Public Function CalculaSituacaoFinalProduto(ByVal IDProduto As Integer, ByVal IDArmazem As Integer, ByVal IDSector As Integer, ByVal InfoTrimestre As DTOTrimestreActual_Anterior,
                                                    ByVal IDProdutoConfiguracao As Integer, ByVal TipoAuxilio As TipoAuxilio_EnumID, ByVal Flag As Boolean,
                                                    ByVal Lista1 As Object, ByVal Lista2 As Object, ByVal UsaContabilidade As Boolean) As DTOProdutoExistencia
            Dim res As New DTOProdutoExistencia With {.Nome_Produto = "", .Preco_Unitario = 0}
            Dim dtP As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Sase, "SELECT NomeProduto FROM P_Produto WHERE PK_Produto = @Produto", SQL.Parameter("Produto", IDProduto))
            If dtP.Rows.Count > 0 Then res.Nome_Produto = dtP.Rows(0).Try("NomeProduto", "")

            Dim dt As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Sase,
                                        "SELECT SUM(E.QuantidadeEntrada * EP.PrecoSemIva) Valor, SUM(E.QuantidadeEntrada) Quantidade " &
                                        "FROM S_ProdutoEntrada E INNER JOIN S_EncargoProduto EP ON E.FK_EncargoProduto = EP.PK_EncargoProduto " &
                                        "WHERE EP.FK_Produto = @Produto", SQL.Parameter("Produto", IDProduto))
            If dt.Rows.Count > 0 Then
                Dim quantidade As Double = dt.Rows(0).Try("Quantidade", 0.0)
                If quantidade <> 0 Then res.Preco_Unitario = GLOBAL_.UtilService.Arredonda(dt.Rows(0).Try("Valor", 0.0) / quantidade, 2)
            End If
            Return res
        End Function

    End Class

End Namespace
