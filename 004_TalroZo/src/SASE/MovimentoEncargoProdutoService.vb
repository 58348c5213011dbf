Imports InovarDal
Imports TalroZo.DALDTOsSASE

Namespace SASE
    ''' <summary>
    ''' Carries a charge's product entries into the stock of the SIGE3 program (MovimentarStock), by the
    ''' products' and warehouses' ids in that program (Produto.FK_ProdutoOutroPrograma, Armazem.IDArmazemProgramaExterno).
    ''' </summary>
    Public Class MovimentoEncargoProdutoService

        Private ReadOnly _Estorno As Boolean
        Private ReadOnly _EnderecoIP As String
        Private ReadOnly _Utilizador As String

        ''' <param name="Estorno">The charge reverses another (EstornarEncargo passes True): its quantities leave the stock.</param>
        Public Sub New(ByVal Estorno As Boolean, ByVal EnderecoIP As String, ByVal Utilizador As String)
            _Estorno = Estorno
            _EnderecoIP = EnderecoIP
            _Utilizador = Utilizador
        End Sub

        ''' <summary>
        ''' For each product of the charge and each warehouse line of its entry, moves the difference between the
        ''' quantity now entered and the one entered before (ProdutosInicial: product id to (warehouse id, quantity)
        ''' pairs): an increase enters the stock, a decrease leaves it. A reversal takes every quantity out.
        ''' Products or warehouses with no id in SIGE3 are skipped. Each movement is logged.
        ''' </summary>
        Public Sub GereMovimentosEncargosProdutos(ByVal Encargo As DTOEncargo, ByVal Produtos As List(Of DTOEncargoProduto), ByVal ProdutosInicial As Dictionary(Of Integer, List(Of Tuple(Of Integer, Double))), ByVal UtilizadorLOG As String, ByVal Ws3 As BriteRix.Sige3ws36.SIGE3WebServiceSoapClient)
            If Produtos Is Nothing OrElse Ws3 Is Nothing Then Return
            Dim descricao As String = "RDF Nº " & Encargo.Numero_RDF & " - " & Encargo.Nome_Fornecedor
            For Each p As DTOEncargoProduto In Produtos
                Dim produto As New DALSASE.Produto(p.FK_Produto)
                If produto.IsNew OrElse produto.FK_ProdutoOutroPrograma = 0 Then Continue For

                Dim antes As New Dictionary(Of Integer, Double)
                If ProdutosInicial IsNot Nothing AndAlso ProdutosInicial.ContainsKey(p.FK_Produto) Then
                    For Each t In ProdutosInicial(p.FK_Produto)
                        antes(t.Item1) = If(antes.ContainsKey(t.Item1), antes(t.Item1), 0) + t.Item2
                    Next
                End If
                Dim agora As New Dictionary(Of Integer, Double)
                If p.EntradaProdutoArmazem IsNot Nothing AndAlso p.EntradaProdutoArmazem.EntradasProdutoArmazem IsNot Nothing Then
                    For Each l As DTOEntradaProdutoArmazem In p.EntradaProdutoArmazem.EntradasProdutoArmazem
                        agora(l.FK_Armazem) = If(agora.ContainsKey(l.FK_Armazem), agora(l.FK_Armazem), 0) + l.Quantidade
                    Next
                End If

                For Each idArmazem As Integer In antes.Keys.Union(agora.Keys)
                    Dim diferenca As Double
                    If _Estorno Then
                        diferenca = -Math.Abs(If(agora.ContainsKey(idArmazem), agora(idArmazem), If(antes.ContainsKey(idArmazem), antes(idArmazem), 0)))
                    Else
                        diferenca = If(agora.ContainsKey(idArmazem), agora(idArmazem), 0) - If(antes.ContainsKey(idArmazem), antes(idArmazem), 0)
                    End If
                    If diferenca = 0 Then Continue For
                    Dim armazem As New DALSASE.Armazem(idArmazem)
                    If armazem.IsNew OrElse armazem.IDArmazemProgramaExterno = 0 Then Continue For
                    Dim tipo As BriteRix.Sige3ws36.ProdutoIOTipo = If(diferenca > 0, BriteRix.Sige3ws36.ProdutoIOTipo.Entrada, BriteRix.Sige3ws36.ProdutoIOTipo.Saida)
                    Dim r = Ws3.MovimentarStock(CStr(produto.FK_ProdutoOutroPrograma), tipo, CSng(Math.Abs(diferenca)), CStr(armazem.IDArmazemProgramaExterno), descricao, CDec(p.Preco_SemIva))
                    Dim resultado As String = If(r Is Nothing, "", If(r.Ok, "OK", r.Message))
                    Call New AuxiliosGalmelioService().SaveLog("MOVIMENTO STOCK SIGE", Encargo.PK_Encargo, "",
                        tipo.ToString & " " & Math.Abs(diferenca) & " de " & produto.NomeProduto & " no armazém " & armazem.NomeArmazem & " (" & resultado & ") IP " & _EnderecoIP,
                        0, "", If(String.IsNullOrEmpty(UtilizadorLOG), _Utilizador, UtilizadorLOG))
                Next
            Next
        End Sub

    End Class
End Namespace
