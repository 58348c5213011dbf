Imports InovarDal
Imports TalroZo.DALDTOsSASE

Namespace SASE
    Partial Public Class EncargosService

        ''' <summary>One charge of the school by its key; Nothing when there is none.</summary>
        Public Function GetEncargo(IDEscola As Integer, PKEncargo As Integer) As DTOEncargo
            ' Wraps the key in a one-item list for the list-based lookup and keeps its first
            ' result.
            Return GetEncargo(IDEscola, New List(Of Integer) From {PKEncargo}).FirstOrDefault()
        End Function

        ''' <summary>
        ''' Stores the charge (S_Encargos; a new row when PK_Encargo is 0) of that school and economic year and its
        ''' products (S_EncargoProdutos; a new row when PK_EncargoProduto is 0), and returns the charge's key.
        ''' Blank or "--" dates are left empty, as GetEncargo shows an empty date.
        ''' </summary>
        Public Function SaveEncargo(DTO As DTOEncargo, Produtos As List(Of DTOEncargoProduto), IDEscola As Integer, AnoEconomico As Integer, UtilizadorLOG As String) As Integer
            ' A key of 0 creates a new charge. Otherwise the stored row is loaded, and every
            ' non-date column below is overwritten from the DTO, so an update needs the full DTO.
            Dim enc As DALSASE.Encargo = If(DTO.PK_Encargo = 0, New DALSASE.Encargo(), New DALSASE.Encargo(DTO.PK_Encargo))
            enc.Fk_Escola = IDEscola
            enc.AnoEconomico = AnoEconomico
            enc.NumeroRequisicao = DTO.Numero_Requisicao
            enc.CodigoRequisicao = DTO.Codigo_Requisicao
            enc.NumeroRDF = DTO.Numero_RDF
            enc.CodigoRDF = DTO.Codigo_RDF
            enc.Fk_Fornecedor = DTO.FK_Fornecedor
            enc.ValorTotalSemIva = CDec(DTO.Valor_TotalSemIva)
            enc.ValorTotalIva = CDec(DTO.Valor_TotalIva)
            enc.ValorTotalComIva = CDec(DTO.Valor_TotalComIva)
            enc.ValorTotalSemIvaInicial = CDec(DTO.ValorTotalSemIvaInicial)
            enc.ValorTotalIvaInicial = CDec(DTO.ValorTotalIvaInicial)
            enc.ValorTotalComIvaInicial = CDec(DTO.ValorTotalComIvaInicial)
            enc.Fk_FolhaCofreMovimento = DTO.FK_FolhaCofreMovimento
            enc.NumeroFatura = DTO.Numero_Fatura
            enc.Fk_FormaPagamento = DTO.FK_TipoPagamento
            enc.Fk_Setor = DTO.FK_Setor
            enc.NumeroDeCompromisso = DTO.NumeroCompromisso
            enc.Fk_ClEconomica = DTO.FK_ClEconomica
            enc.ClEconomica = DTO.ClEconomica
            enc.Ff = DTO.Ff
            enc.Atividade = DTO.Atividade
            enc.NumAutorizacao = DTO.NumAutorizacao
            enc.Observacoes = DTO.Observacoes
            enc.ExtraOrcamental = DTO.ExtraOrcamental
            enc.Fk_Folio = DTO.FK_Folio
            enc.Fk_EncargoEstornado = DTO._FKEncargoEstornado
            enc.NumExtraO = DTO.NumExtraO
            ' d is reused for each date. A field is assigned only when its own parse succeeds, so
            ' a value left from an earlier date never reaches another field.
            Dim d As Date
            ' A blank, "--" or unparsable date leaves the field unassigned. On an existing charge
            ' the stored date is therefore kept rather than cleared.
            If LeData(DTO.Data_Requisicao, d) Then enc.DataRequisicao = d
            If LeData(DTO.Data_RDF, d) Then enc.DataRDF = d
            If LeData(DTO.DataCompromisso, d) Then enc.DataDeCompromisso = d
            If LeData(DTO.Data_Fatura, d) Then enc.DataFatura = d
            If LeData(DTO.Data_Pagamento, d) Then enc.DataPagamento = d
            If LeData(DTO.Data_AutorizacaoPag, d) Then enc.DataAutorizacaoPagam = d
            ' The charge is saved before its products so that enc.Pk_Encargo holds the key each
            ' product row points to.
            enc.Save(UtilizadorLOG)

            ' With no list, only the charge is stored. Existing product rows missing from the list
            ' are neither changed nor deleted.
            If Produtos IsNot Nothing Then
                For Each p As DTOEncargoProduto In Produtos
                    ' When the charge itself is new, every product becomes a new row even if it
                    ' carries a key. EstornarEncargo resets PK_Encargo to 0, so the reversal gets
                    ' copies rather than taking over the original's product rows.
                    Dim ep As DALSASE.EncargoProduto = If(p.PK_EncargoProduto = 0 OrElse DTO.PK_Encargo = 0, New DALSASE.EncargoProduto(), New DALSASE.EncargoProduto(p.PK_EncargoProduto))
                    ep.Fk_Encargo = enc.Pk_Encargo
                    ep.Fk_Produto = p.FK_Produto
                    ep.Fk_RelacaoNecessidadesProduto = p.FK_RelacaoNecessidadesProduto
                    ep.Fk_Iva = p.FK_Iva
                    ep.Fk_IvaInicial = p.FK_IvaInicial
                    ep.QuantidadeRequisitada = CDec(p.Quantidade_Requisitada)
                    ep.QuantidadeRequisitadaInicial = CDec(p.QuantidadeRequisitadaInicial)
                    ep.PrecoSemIva = CDec(p.Preco_SemIva)
                    ep.PrecoSemIvaInicial = CDec(p.PrecoSemIvaInicial)
                    ep.NotaCredito = CDec(p.NotaCredito)
                    ep.Save(UtilizadorLOG)
                Next
            End If
            ' For a new charge this is the key obtained by the Save above.
            Return enc.Pk_Encargo
        End Function

        ''' <summary>
        ''' Parses with pt-PT rules, so numeric dates read day first: "03/04" is 3 April. On False
        ''' the output is not used by callers.
        ''' </summary>
        Private Shared Function LeData(ByVal Texto As String, ByRef Data As Date) As Boolean
            ' Trimming makes " -- " count as missing too. The list methods display "--" for absent
            ' dates, so those texts come back here as no date.
            If String.IsNullOrWhiteSpace(Texto) OrElse Texto.Trim = "--" Then Return False
            Return Date.TryParse(Texto, New Globalization.CultureInfo("pt-PT"), Globalization.DateTimeStyles.None, Data)
        End Function

    End Class
End Namespace
