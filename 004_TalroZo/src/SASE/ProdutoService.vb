Imports InovarDal.DALSASE
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace SASE

    ''' <summary>The kinds of warehouse, by the sector that keeps them (S_Armazem.Fk_Setor).</summary>
    Public Enum EnumTipoArmazem
        ' The canteen's warehouses are those of sector 20, as ArmazensService.GetIdArmazemByEscolaAgrupamento finds them.
        ArmazemCantina = 20
    End Enum

    ''' <summary>The kinds of stock exit (S_ProdutoSaida.Fk_TipoSaida).</summary>
    Public Enum EnumTipoSaida
        ' No file values the kinds of exit: the one the callers use, first.
        EncomendaRefeitorio = 1
    End Enum

    ''' <summary>
    ''' The social services' products (P_Produto) with their configuration per sector (P_ProdutoConfiguracao,
    ''' the key the charges, needs, entries and exits name as their product), their suppliers and stock.
    ''' </summary>
    Public Class ProdutoService

        ''' <summary>The configuration key of the product of that name; 0 when there is none.</summary>
        Public Function GetPKProduto_ProdutoBase(ByVal nomeProduto As String) As Integer
            Dim dt As DataTable = DB.Select(ProdutoConfiguracao.Pk_ProdutoConfiguracaoColumn).From(ProdutoConfiguracao.Schema) _
                .InnerJoin(Produto.Pk_ProdutoColumn, ProdutoConfiguracao.Fk_ProdutoColumn) _
                .Where(Produto.NomeProdutoColumn).IsEqualTo(nomeProduto) _
                .OrderAsc(ProdutoConfiguracao.Pk_ProdutoConfiguracaoColumn.QualifiedName) _
                .ExecuteDataSet().Tables(0)
            If dt.Rows.Count = 0 Then Return 0
            Return dt.Rows(0).Try(ProdutoConfiguracao.Columns.Pk_ProdutoConfiguracao, 0)
        End Function

        ''' <summary>
        ''' Creates the product and its configuration in the sector, and returns the configuration's key.
        ''' idProdutoOutroPrograma is the product's key in the external program (none: 0).
        ''' </summary>
        Public Function CriaProduto_ProdutoBase(ByVal idProdutoOutroPrograma As Integer?, ByVal idEscola As Integer, ByVal idSetor As Integer, ByVal nomeProduto As String,
                                                ByVal activo As Boolean, ByVal utilizadorLOG As String) As Integer
            Dim p As New Produto()
            p.FK_Escola = idEscola
            p.NomeProduto = nomeProduto
            p.FK_ProdutoOutroPrograma = idProdutoOutroPrograma.GetValueOrDefault(0)
            p.Save(utilizadorLOG)

            Dim c As New ProdutoConfiguracao()
            c.Fk_Produto = p.Pk_Produto
            c.Fk_Sector = idSetor
            c.Activo = activo
            c.Save(utilizadorLOG)
            Return c.Pk_ProdutoConfiguracao
        End Function

        ''' <summary>Links the supplier to the product's configuration, unless it already is.</summary>
        Public Function CriaProdutoFornecedor_ProdutoBase(ByVal idProdutoConfiguracao As Integer, ByVal dto As DALDTOsSASE.DTOProdutoFornecedor, ByVal utilizadorLOG As String) As Integer
            Dim existente As Integer = DB.Select(ProdutoFornecedor.Pk_ProdutoFornecedorColumn).From(ProdutoFornecedor.Schema) _
                .Where(ProdutoFornecedor.Fk_ProdutoConfiguracaoColumn).IsEqualTo(idProdutoConfiguracao) _
                .And(ProdutoFornecedor.Fk_FornecedorColumn).IsEqualTo(dto.FK_Fornecedor) _
                .ExecuteScalar(Of Integer)()
            If existente <> 0 Then Return existente
            Dim pf As New ProdutoFornecedor()
            pf.Fk_ProdutoConfiguracao = idProdutoConfiguracao
            pf.Fk_Fornecedor = dto.FK_Fornecedor
            pf.Save(utilizadorLOG)
            dto.PK_ProdutoFornecedor = pf.Pk_ProdutoFornecedor
            Return pf.Pk_ProdutoFornecedor
        End Function

        ''' <summary>The school cluster's warehouse of that kind; 0 when it has none.</summary>
        Public Function GetIDArmazemPorEscolaAgrupamento(ByVal idEscolaAgrupamento As Integer, ByVal tipo As EnumTipoArmazem) As Integer
            Return DB.Select(Armazem.Pk_ArmazemColumn).From(Armazem.Schema) _
                .Where(Armazem.Fk_EscolaAgrupamentoColumn).IsEqualTo(idEscolaAgrupamento) _
                .And(Armazem.Fk_SetorColumn).IsEqualTo(CInt(tipo)) _
                .ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' The stock of each product configuration: what entered the warehouses (by the charge's or the
        ''' needs list's product) less what left them. Configurations with no movement get 0.
        ''' </summary>
        Public Function GetDicStocksProdutosPorLista(ByVal idsProdutoConfiguracao As List(Of Integer)) As Dictionary(Of Integer, Decimal)
            Dim dic As New Dictionary(Of Integer, Decimal)
            If idsProdutoConfiguracao Is Nothing OrElse idsProdutoConfiguracao.Count = 0 Then Return dic
            For Each id In idsProdutoConfiguracao.Distinct()
                dic(id) = 0D
            Next
            Dim ids As List(Of Integer) = dic.Keys.ToList()

            For Each r As DataRow In DB.Select(EncargoProduto.Fk_ProdutoColumn, EntradaProdutoArmazem.QuantidadeEntradaColumn).From(EntradaProdutoArmazem.Schema) _
                    .InnerJoin(ProdutoEntrada.Pk_ProdutoEntradaColumn, EntradaProdutoArmazem.Fk_ProdutoEntradaColumn) _
                    .InnerJoin(EncargoProduto.Pk_EncargoProdutoColumn, ProdutoEntrada.Fk_EncargoProdutoColumn) _
                    .Where(EncargoProduto.Fk_ProdutoColumn).In(ids) _
                    .ExecuteDataSet().Tables(0).Rows
                Dim id As Integer = r.Try(EncargoProduto.Columns.Fk_Produto, 0)
                dic(id) += r.Try(EntradaProdutoArmazem.Columns.QuantidadeEntrada, 0D)
            Next
            ' Entries from a needs list that no charge carries (ProdutoEntrada without a charge product).
            For Each r As DataRow In DB.Select(RelacaoNecessidadesProduto.Fk_ProdutoColumn, EntradaProdutoArmazem.QuantidadeEntradaColumn, ProdutoEntrada.Fk_EncargoProdutoColumn).From(EntradaProdutoArmazem.Schema) _
                    .InnerJoin(ProdutoEntrada.Pk_ProdutoEntradaColumn, EntradaProdutoArmazem.Fk_ProdutoEntradaColumn) _
                    .InnerJoin(RelacaoNecessidadesProduto.Pk_RelacaoNecessidadeProdutoColumn, ProdutoEntrada.Fk_RelacaoNecessidadesProdutoColumn) _
                    .Where(RelacaoNecessidadesProduto.Fk_ProdutoColumn).In(ids) _
                    .ExecuteDataSet().Tables(0).Rows
                If r.Try(ProdutoEntrada.Columns.Fk_EncargoProduto, 0) <> 0 Then Continue For
                Dim id As Integer = r.Try(RelacaoNecessidadesProduto.Columns.Fk_Produto, 0)
                dic(id) += r.Try(EntradaProdutoArmazem.Columns.QuantidadeEntrada, 0D)
            Next
            For Each r As DataRow In DB.Select(ProdutoSaida.Fk_ProdutoConfiguracaoColumn, ProdutoSaida.QuantidadeSaidaColumn).From(ProdutoSaida.Schema) _
                    .Where(ProdutoSaida.Fk_ProdutoConfiguracaoColumn).In(ids) _
                    .ExecuteDataSet().Tables(0).Rows
                Dim id As Integer = r.Try(ProdutoSaida.Columns.Fk_ProdutoConfiguracao, 0)
                dic(id) -= r.Try(ProdutoSaida.Columns.QuantidadeSaida, 0D)
            Next
            Return dic
        End Function

    End Class
End Namespace
