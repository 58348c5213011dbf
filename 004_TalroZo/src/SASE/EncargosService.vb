' Cancels SASE commitments (Encargo records) and answers questions about them: which are
' cancelled, whether a commitment number is already taken, and which products a commitment holds.
' AnulaEncargo drives the cancellation: it asks the accounting service first, then blanks the
' record, removes its products through DeleteProdutoEncargo, detaches images, invoices and
' merit-grant links, and finally uses CheckNumeroCompromissoJaExiste to decide the result. For
' economic years from 2016, and only when the school has accounting, the accounting service is
' consulted before the local Encargo table. The product readers share one row-to-DTO pattern that
' adds stock entries and budget-cover numbers to each product line.
Imports InovarDal
Imports InovarDal.DALSASE
Imports TalroZo.DALDTOsSASE
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports i9.Services
Imports i9.Services.TO

Namespace SASE
    Partial Public Class EncargosService

        ''' <summary>
        ''' Returns False either when accounting refuses the cancellation or when the commitment was
        ''' the highest-numbered one (see the final check), so a False result does not by itself
        ''' mean nothing was changed.
        ''' </summary>
        Public Function AnulaEncargo(idEncargo As Integer, TemContabilidade As Boolean, LogUtilizadorIP As String, DataPOC As DateTime) As Boolean

            Dim FolhaCofreEntrada As New DALSASE.FolhaCofreEntrada(0)

            Dim Encargo As New Encargo(idEncargo)
            ' The commitment and RDF numbers and the economic year are read before the fields are
            ' cleared, because the later steps need the original values.
            Dim NumeroCompromisso As Integer = Encargo.NumeroDeCompromisso

            Dim NumeroRDF As Integer = 0
            If Encargo.NumeroRDFHasValue Then
                NumeroRDF = Encargo.NumeroRDF
            End If
            Dim anoEconomico = Encargo.AnoEconomico
            ' Accounting is informed only from economic year 2016 and only when the school has
            ' accounting. Its entries are cancelled before any local data is cleared, and nothing
            ' is changed locally when that cancellation does not succeed.
            If anoEconomico >= 2016 And TemContabilidade = True Then
                Dim ResultadoOperacao As Boolean
                Dim ComunicacaoContabilidadeService As New ComunicacaoContabilidadeService
                ' The accounting cancellation covers entries from every listed origin (the RDF
                ' variants, analytic entries and both commitment-closing origins), all keyed by
                ' this encargo id.
                ResultadoOperacao = ComunicacaoContabilidadeService.CancelLancamentoPOC_EncargosContabilidade(idEncargo, New List(Of String) From {OrigemLancamento.RDF, OrigemLancamento.RDFTRANSFARM, OrigemLancamento.RDFLIBERTMONT, OrigemLancamento.RDFAUT, OrigemLancamento.RDFRELNEC, OrigemLancamento.ANALITICA, ContabilidadeDAL.OrigemLancamento.COMPROMENCERRAMENTOREQ.NomeReduzido, ContabilidadeDAL.OrigemLancamento.COMPROMENCERRAMENTO.NomeReduzido}, LogUtilizadorIP, DataPOC)
                If Not ResultadoOperacao Then
                    Return False
                End If
            End If
            '15-11-2012 alteração. anula logica comprometidos

            Encargo.CodigoRDF = ""
            ' The record is kept but emptied: document codes, dates, supplier, sector, totals and
            ' classification links are reset. NumeroDeCompromisso, AnoEconomico, Fk_Escola,
            ' NumExtraO and the initial totals are not touched, so the number stays reserved and
            ' those values still reach the accounting update below.
            Encargo.CodigoRequisicao = ""
            Encargo.DataFaturaHasValue = False
            Encargo.DataPagamentoHasValue = False
            Encargo.DataRDFHasValue = False
            Encargo.NumeroRequisicao = 0
            Encargo.DataRequisicaoHasValue = False
            Encargo.Fk_FolhaCofre = 0
            Encargo.Fk_FolhaCofreMovimento = 0
            Encargo.Fk_FormaPagamento = 0
            Encargo.Fk_Fornecedor = 0
            Encargo.Fk_Setor = 0
            Encargo.NumeroFatura = ""
            Encargo.NumeroRDF = 0
            Encargo.ValorTotalComIva = 0
            Encargo.ValorTotalIva = 0
            Encargo.ValorTotalSemIva = 0
            Encargo.Fk_EncargoEstornado = 0
            Encargo.DataAutorizacaoPagamHasValue = False
            Encargo.NumAutorizacao = 0
            Encargo.Fk_RubricaColuna6 = 0
            Encargo.Fk_Folio = 0
            Encargo.Atividade = ""
            Encargo.Ff = ""
            Encargo.ClEconomica = ""
            Encargo.Fk_EncargoEstornado = 0
            Encargo.Fk_ClEconomica = 0
            ' Saving only when something changed avoids a write, and its log entry, for a record
            ' that was already blank.
            If Encargo.IsDirty() Then
                Encargo.Save(LogUtilizadorIP)
            End If


            'limpa produtos
            Dim colEncargoProduto = (From c As EncargoProduto In New EncargoProdutoCollection().Where(EncargoProduto.Columns.Fk_Encargo, idEncargo).Load()).Select(Function(x) x.Pk_EncargoProduto).ToList
            ' Each product line goes through DeleteProdutoEncargo, so its necessity links are
            ' reopened and its stock entries removed, not just the EncargoProduto row.
            colEncargoProduto.ForEach(Sub(a) Me.DeleteProdutoEncargo(a))

            ' The scanned documents attached to the commitment are removed by foreign key; with no
            ' matching rows nothing is deleted.
            SubSonic.ActiveRecord(Of DALIMAGENS.DocumentosSaseEncargo).Delete(DALIMAGENS.DocumentosSaseEncargo.Columns.Fk_Encargo, idEncargo)

            ' An RDF number of 0 means no expense document was issued, so no invoices can point to
            ' it.
            If NumeroRDF <> 0 Then
                Dim dt As DataTable

                ' Invoices are matched only by NumeroDocumentoGeral, which repeats across years,
                ' so the requisition date returned by the join is kept to filter by year.
                dt = InovarDal.DALSASE.DB.Select(FacturaDeRequisicaoPorSinistro.Columns.Pk_FacturaDeRequisicaoPorSinistro & " AS PK", RequisicaoPorSinistro.Columns.Data).From(FacturaDeRequisicaoPorSinistro.Schema).InnerJoin(RequisicaoPorSinistro.Pk_RequisicaoPorSinistroColumn, FacturaDeRequisicaoPorSinistro.Fk_FacturaDeRequisicaoPorSinistro_RequisicaoPorSinistroColumn).Where(FacturaDeRequisicaoPorSinistro.Columns.NumeroDocumentoGeral).IsEqualTo(NumeroRDF).ExecuteDataSet().Tables(0)
                For Each row As DataRow In dt.Rows
                    ' Example: with NumeroRDF 12 and economic year 2015, an invoice whose
                    ' requisition is dated 2014 keeps its number 12, and only the 2015 one is
                    ' reset to 0.
                    If UtilService.CDateMinha(row("Data")).Year <> anoEconomico Then
                        Continue For
                    End If
                    Dim FacturaDeRequisicaoPorSinistro As New FacturaDeRequisicaoPorSinistro(row("PK"))
                    FacturaDeRequisicaoPorSinistro.NumeroDocumentoGeral = 0
                    FacturaDeRequisicaoPorSinistro.Save(LogUtilizadorIP)
                Next

            End If

            If anoEconomico >= 2016 And TemContabilidade = True Then
                Dim EncargosBL As New ContabilidadeDAL.DAL.EncargosService

                ' The fields were blanked above, so this sends the kept commitment number with
                ' zeroed totals, supplier and classification, bringing the accounting copy in line
                ' with the local record.
                EncargosBL.UpdateDadosEncargoDoSase(idEncargo, NumeroCompromisso, 0, 0, Encargo.Fk_Fornecedor, Encargo.Fk_ClEconomica,
                                   Encargo.ValorTotalSemIva, Encargo.ValorTotalIva, Encargo.ValorTotalComIva, Encargo.Fk_Folio,
                                   Encargo.Fk_EncargoEstornado, Encargo.NumExtraO, Encargo.ValorTotalComIvaInicial, Encargo.ValorTotalIvaInicial, Encargo.ValorTotalSemIvaInicial, LogUtilizadorIP)
            End If

            Dim BS As New BolsaMeritoService
            ' Any merit-grant links to this commitment are dropped through the same list-based
            ' call used for bulk deletes.
            BS.DeleteCompromissosAssociadosBM(New List(Of Integer) From {idEncargo})

            ' When no other commitment in the same school and year holds the next number, this one
            ' is the last issued; a number of 0 never takes this branch. Example: number 7 with no
            ' 8 in use gives False, and for years before 2016 the blanked row is deleted outright,
            ' whereas an existing 8 keeps the row and returns True.
            If Not CheckNumeroCompromissoJaExiste(Encargo.Fk_Escola, idEncargo, Encargo.AnoEconomico, NumeroCompromisso + 1, TemContabilidade) AndAlso NumeroCompromisso <> 0 Then

                If anoEconomico < 2016 Then
                    SubSonic.ActiveRecord(Of DALSASE.Encargo).Delete(idEncargo)
                End If

                AnulaEncargo = False
            Else
                AnulaEncargo = True
            End If

        End Function

        ''' <summary>
        ''' A commitment counts as cancelled when at least one log row with the accounting
        ''' delete/cancel description points to its id; the log table, not the Encargo row, is the
        ''' source.
        ''' </summary>
        Public Function EncargoAnulado(Fk_Encargo As Integer) As Boolean
            Dim q = InovarDal.DALSASE.DB.Select(Log.Columns.Pk_Log) _
            .From(Log.Schema) _
            .Where(Log.Columns.DescricaoLog).IsEqualTo("CONTABILIDADE APAGAR/ANULAR COMPROMISSOS") _
            .And(Log.Columns.Fk_TabelaRegisto).IsEqualTo(Fk_Encargo) _
            .ExecuteDataSet().Tables(0)

            Return q.Rows.Count > 0

        End Function

        ''' <summary>
        ''' Returns the ids of every commitment that has that same cancellation log entry, each id
        ''' once.
        ''' </summary>
        Public Function GetLstIdEncargosAnulados() As List(Of Integer)
            GetLstIdEncargosAnulados = New List(Of Integer)
            Dim q = InovarDal.DALSASE.DB.Select("DISTINCT " & Log.Columns.Fk_TabelaRegisto) _
            .From(Log.Schema) _
            .Where(Log.Columns.DescricaoLog).IsEqualTo("CONTABILIDADE APAGAR/ANULAR COMPROMISSOS") _
            .And(Log.Columns.Fk_TabelaRegisto).IsGreaterThan(0) _
            .ExecuteDataSet().Tables(0)

            For Each row As DataRow In q.Rows
                ' A missing or non-numeric value comes back as 0 and is skipped, so the list holds
                ' only positive ids.
                Dim Fk_Encargo As Integer = row.Try(Log.Columns.Fk_TabelaRegisto, 0)
                If Fk_Encargo = 0 Then Continue For
                GetLstIdEncargosAnulados.Add(Fk_Encargo)
            Next
        End Function

        ''' <summary>
        ''' True means another commitment in the same school and economic year already uses the
        ''' number; the record given by PKEncargo is excluded so a commitment never conflicts with
        ''' itself.
        ''' </summary>
        Public Function CheckNumeroCompromissoJaExiste(IDEscola As Integer, PKEncargo As Integer, AnoEconomico As Integer, NumeroCompromisso As Integer, TemContabilidade As Boolean) As Boolean

            If AnoEconomico >= 2016 And TemContabilidade = True Then
                Dim ComunicacaoContabilidadeService As New ComunicacaoContabilidadeService
                ' A hit in accounting answers at once; a miss still falls through to the local
                ' check, so a number is free only when both sources agree.
                Dim ExistenoSGC = ComunicacaoContabilidadeService.CheckNumeroCompromissoJaExisteContabilidade(IDEscola, PKEncargo, AnoEconomico, NumeroCompromisso)
                If ExistenoSGC Then
                    Return True
                End If
            End If


            Dim dt As DataSet
            ' Passing PKEncargo 0 excludes nothing, which checks the number against all
            ' commitments of the school and year.
            dt = InovarDal.DALSASE.DB.Select(Encargo.Columns.Pk_Encargo).From(Encargo.Schema).Where(Encargo.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Encargo.Columns.AnoEconomico).IsEqualTo(AnoEconomico) _
                .And(Encargo.Columns.NumeroDeCompromisso).IsEqualTo(NumeroCompromisso).And(Encargo.Columns.Pk_Encargo).IsNotEqualTo(PKEncargo).ExecuteDataSet

            Return dt.Tables(0).Rows.Count > 0
        End Function

        ''' <summary>
        ''' Returns a count, not a flag: how many other commitments of the same school, year and
        ''' number belong to a supplier other than idfornecedor. 0 means every holder of the number
        ''' uses that supplier or there is none.
        ''' </summary>
        Public Function CheckExisteNumeroCompromissoComFornecedorDiferente(IDEscola As Integer, PKEncargo As Integer, AnoEconomico As Integer,
                                                                           NumeroCompromisso As Integer, idfornecedor As Integer) As Integer
            Dim dt As DataTable
            dt = InovarDal.DALSASE.DB.Select(Encargo.Columns.Pk_Encargo).From(Encargo.Schema).Where(Encargo.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Encargo.Columns.AnoEconomico).IsEqualTo(AnoEconomico) _
                .And(Encargo.Columns.NumeroDeCompromisso).IsEqualTo(NumeroCompromisso).And(Encargo.Columns.Pk_Encargo).IsNotEqualTo(PKEncargo) _
                .And(Encargo.Columns.Fk_Fornecedor).IsNotEqualTo(idfornecedor).ExecuteDataSet().Tables(0)

            Return dt.Rows.Count
        End Function

        ''' <summary>
        ''' The search is by year, commitment number and RDF number only, with no school filter;
        ''' when several rows match, the scalar is the first one the database returns.
        ''' </summary>
        Public Function GetIDCOmpromissoPorNum_E_RDF(AnoEconomico As Integer, NumeroCompromisso As Integer, numeroRDF As Integer) As Integer

            GetIDCOmpromissoPorNum_E_RDF = InovarDal.DALSASE.DB.Select(Encargo.Columns.Pk_Encargo).From(Encargo.Schema).Where(Encargo.Columns.AnoEconomico).IsEqualTo(AnoEconomico) _
            .And(Encargo.Columns.NumeroDeCompromisso).IsEqualTo(NumeroCompromisso).And(Encargo.Columns.NumeroRDF).IsEqualTo(numeroRDF).ExecuteScalar(Of Integer)()


        End Function


        ''' <summary>
        ''' Same lookup without the commitment number: the first commitment of that year carrying
        ''' the RDF number, across all schools.
        ''' </summary>
        Public Function GetPKEncargoPorRDF(AnoEconomico As Integer, numeroRDF As Integer) As Integer

            GetPKEncargoPorRDF = InovarDal.DALSASE.DB.Select(Encargo.Columns.Pk_Encargo).From(Encargo.Schema).Where(Encargo.Columns.AnoEconomico).IsEqualTo(AnoEconomico) _
            .And(Encargo.Columns.NumeroRDF).IsEqualTo(numeroRDF).ExecuteScalar(Of Integer)()

        End Function

        ''' <summary>
        ''' Builds one DTO per product line of a commitment, adding the stock entry made for it and
        ''' the budget-cover number of the necessity it came from.
        ''' </summary>
        Public Function GetProdutosEncargo(IDEncargo As Integer, IDEscola As Integer, TemContabilidade As Boolean) As List(Of DTOEncargoProduto)
            Dim SS = New SetoresService
            Dim EPAS = New EntradasProdutoArmazensService
            GetProdutosEncargo = New List(Of DTOEncargoProduto)


            'Carrega os Cabimentos do contabilidade para os respectivos produtos dos relatorio de necessidades
            Dim dcCabimentos As New Generic.Dictionary(Of Integer, DTODadosCabimento)
            ' Budget covers are keyed by RelacaoNecessidade id; without accounting the dictionary
            ' stays empty and every line gets cover number 0.
            If TemContabilidade = True Then
                Dim BL As New ComunicacaoContabilidadeService
                dcCabimentos = BL.GetDcCabimentosSASE()
            End If

            Dim dt As DataTable
            ' DISTINCT only folds identical rows from the outer joins; a product line linked to
            ' several necessity-link rows with different VAT adjustments still yields one row per
            ' link.
            dt = InovarDal.DALSASE.DB.Select("DISTINCT " & EncargoProduto.Columns.Pk_EncargoProduto,
                                             EncargoProduto.Columns.Fk_Encargo,
                                             EncargoProduto.Columns.Fk_Produto,
                                             EncargoProduto.Columns.Fk_RelacaoNecessidadesProduto,
                                             Encargo.Columns.Fk_Setor,
                                             RelacaoNecessidade.Columns.Numero,
                                             Produto.NomeProdutoColumn.QualifiedName & " AS NomeProduto",
                                             EncargoProduto.Columns.Fk_Iva,
                                             Iva.Columns.IvaX,
                                             EncargoProduto.Columns.QuantidadeRequisitada,
                                             EncargoProduto.Columns.PrecoSemIva,
                                             EncargoProduto.Columns.NotaCredito,
                                             RelacaoNecessidade.Columns.Pk_RelacaoNecessidade,
                                             EncargoProduto.Columns.QuantidadeRequisitadaInicial,
                                             EncargoProduto.Columns.PrecoSemIvaInicial,
                                             EncargoProduto.Columns.Fk_IvaInicial,
                                             EncargoProdutoRelNecessidadesProduto.ValorAcertoIvaEncargoColumn.QualifiedName).From(EncargoProduto.Schema) _
                              .InnerJoin(Produto.Pk_ProdutoColumn, EncargoProduto.Fk_ProdutoColumn) _
                              .InnerJoin(Encargo.Pk_EncargoColumn, EncargoProduto.Fk_EncargoColumn) _
                              .LeftOuterJoin(Iva.Pk_IvaColumn, EncargoProduto.Fk_IvaColumn) _
                              .LeftOuterJoin(EncargoProdutoRelNecessidadesProduto.Fk_EncargoProdutoColumn, EncargoProduto.Pk_EncargoProdutoColumn) _
                              .LeftOuterJoin(RelacaoNecessidadesProduto.Pk_RelacaoNecessidadeProdutoColumn, EncargoProduto.Fk_RelacaoNecessidadesProdutoColumn) _
                              .LeftOuterJoin(RelacaoNecessidade.Pk_RelacaoNecessidadeColumn, RelacaoNecessidadesProduto.Fk_RelacaoNecessidadeColumn) _
                              .Where(EncargoProduto.Columns.Fk_Encargo).IsEqualTo(IDEncargo).ExecuteDataSet().Tables(0)

            DataTables.UnNullify(dt, False)

            For Each row As DataRow In dt.Rows
                Dim Numero As Integer = 0
                ' Numero is the necessity-list number and is absent for lines that were not
                ' created from a necessity list, in which case 0 is used.
                If row("Numero") IsNot DBNull.Value Then
                    Numero = row("Numero")
                End If

                Dim EntProdArm As DTOEntradaProdutoEntradaArmazem = Nothing
                ' Stock entries are looked up through the base group of the commitment's sector,
                ' so lines of sectors sharing a base group reach the same warehouse data.
                EntProdArm = EPAS.GetEntradasProdutoArmazem(IDEscola, row.Try("PK_EncargoProduto", 0), SS.GetIDGrupoSetorBasePeloIDSetor(row.Try(Encargo.Columns.Fk_Setor, 0)))

                ' An id of 0 from a line without a necessity list is never a key in the
                ' dictionary, so such lines keep cover number 0.
                Dim IDRelNec As Integer = row.Try(RelacaoNecessidade.Columns.Pk_RelacaoNecessidade, 0)
                Dim NumCab As Integer = 0
                If dcCabimentos.ContainsKey(IDRelNec) Then
                    NumCab = dcCabimentos(IDRelNec).NumeroCabimento
                End If

                ' The initial quantity, price and VAT fall back to 0 when empty, and the VAT
                ' adjustment comes from the necessity-link join; the final flag is always False
                ' here.
                GetProdutosEncargo.Add(New DTOEncargoProduto(row("PK_EncargoProduto"), row("Fk_Encargo"), row("FK_Produto"),
                                                                row("Fk_RelacaoNecessidadesProduto"),
                                                                Numero, row("NomeProduto"), row("FK_Iva"), row(Iva.Columns.IvaX), row("QuantidadeRequisitada"),
                                                row("PrecoSemIva"), row("NotaCredito"), EntProdArm, NumCab,
                                                row.Try(EncargoProduto.Columns.QuantidadeRequisitadaInicial, 0.0),
                                                row.Try(EncargoProduto.Columns.PrecoSemIvaInicial, 0.0),
                                                row.Try(EncargoProduto.Columns.Fk_IvaInicial, 0), row.Try(Of Double)("ValorAcertoIvaEncargo", 0.0), False))

            Next
        End Function

        ''' <summary>
        ''' Finds the other commitments of the same economic year that share the requisition number,
        ''' with no school filter; the current commitment is excluded and each id appears once.
        ''' </summary>
        Public Function GetIdsEncargosComMesmaRequisicao(nrequisicao As Integer, ano As Integer, idencargoactual As Integer) As List(Of Integer)

            Dim dt As DataTable
            dt = InovarDal.DALSASE.DB.Select(Encargo.Columns.Pk_Encargo).From(Encargo.Schema) _
              .Where(Encargo.Columns.AnoEconomico).IsEqualTo(ano) _
              .And(Encargo.Columns.NumeroRequisicao).IsEqualTo(nrequisicao) _
              .And(Encargo.Columns.Pk_Encargo).IsNotEqualTo(idencargoactual) _
              .ExecuteDataSet().Tables(0)


            GetIdsEncargosComMesmaRequisicao = dt.Distinct(Of Integer)(Encargo.Columns.Pk_Encargo).ToList()
        End Function

        ''' <summary>
        ''' Same DTO building as GetProdutosEncargo, but for product lines of several commitments at
        ''' once, such as the ids from GetIdsEncargosComMesmaRequisicao.
        ''' </summary>
        Public Function GetProdutosEncargocomMesmaRequisicao(lidsEncargo As List(Of Integer), IDEscola As Integer, TemContabilidade As Boolean) As List(Of DTOEncargoProduto)
            Dim SS = New SetoresService
            Dim EPAS = New EntradasProdutoArmazensService
            GetProdutosEncargocomMesmaRequisicao = New List(Of DTOEncargoProduto)


            'Carrega os Cabimentos do contabilidade para os respectivos produtos dos relatorio de necessidades
            Dim dcCabimentos As New Generic.Dictionary(Of Integer, DTODadosCabimento)
            If TemContabilidade = True Then
                Dim BL As New ComunicacaoContabilidadeService
                dcCabimentos = BL.GetDcCabimentosSASE()
            End If

            Dim dt As DataTable
            ' Unlike GetProdutosEncargo there is no DISTINCT and no join to the necessity-link
            ' table, so the VAT adjustment is passed as 0.0 below.
            dt = InovarDal.DALSASE.DB.Select(EncargoProduto.Columns.Pk_EncargoProduto,
                                             EncargoProduto.Columns.Fk_Encargo, EncargoProduto.Columns.Fk_Produto,
                                             EncargoProduto.Columns.Fk_RelacaoNecessidadesProduto,
                                             Encargo.Columns.Fk_Setor, RelacaoNecessidade.Columns.Numero,
                                             Produto.NomeProdutoColumn.QualifiedName & " AS NomeProduto",
                                             EncargoProduto.Columns.Fk_Iva, Iva.Columns.IvaX, EncargoProduto.Columns.QuantidadeRequisitada,
                                             EncargoProduto.Columns.PrecoSemIva, EncargoProduto.Columns.NotaCredito, RelacaoNecessidade.Columns.Pk_RelacaoNecessidade,
                                             EncargoProduto.Columns.QuantidadeRequisitadaInicial, EncargoProduto.Columns.PrecoSemIvaInicial, EncargoProduto.Columns.Fk_IvaInicial).From(EncargoProduto.Schema) _
                              .InnerJoin(Produto.Pk_ProdutoColumn, EncargoProduto.Fk_ProdutoColumn) _
                              .InnerJoin(Encargo.Pk_EncargoColumn, EncargoProduto.Fk_EncargoColumn) _
                              .LeftOuterJoin(Iva.Pk_IvaColumn, EncargoProduto.Fk_IvaColumn) _
                              .LeftOuterJoin(RelacaoNecessidadesProduto.Pk_RelacaoNecessidadeProdutoColumn, EncargoProduto.Fk_RelacaoNecessidadesProdutoColumn) _
                              .LeftOuterJoin(RelacaoNecessidade.Pk_RelacaoNecessidadeColumn, RelacaoNecessidadesProduto.Fk_RelacaoNecessidadeColumn) _
                              .Where(EncargoProduto.Columns.Fk_Encargo).In(lidsEncargo).ExecuteDataSet().Tables(0)

            DataTables.UnNullify(dt, False)


            ' Each row becomes one DTO with the same defaults: necessity-list number 0 when
            ' absent, stock entry by base sector group, and cover number only when accounting data
            ' was loaded.
            For Each row As DataRow In dt.Rows
                Dim Numero As Integer = 0
                If row("Numero") IsNot DBNull.Value Then
                    Numero = row("Numero")
                End If

                Dim EntProdArm As DTOEntradaProdutoEntradaArmazem = Nothing
                EntProdArm = EPAS.GetEntradasProdutoArmazem(IDEscola, row.Try("PK_EncargoProduto", 0), SS.GetIDGrupoSetorBasePeloIDSetor(row.Try(Encargo.Columns.Fk_Setor, 0)))

                Dim NumCab As Integer = 0
                Dim IDRelNec As Integer = row.Try(RelacaoNecessidade.Columns.Pk_RelacaoNecessidade, 0)

                If dcCabimentos.ContainsKey(IDRelNec) Then
                    NumCab = dcCabimentos(IDRelNec).NumeroCabimento
                End If

                GetProdutosEncargocomMesmaRequisicao.Add(New DTOEncargoProduto(row("PK_EncargoProduto"), row("Fk_Encargo"), row("FK_Produto"),
                                                                row("Fk_RelacaoNecessidadesProduto"),
                                                                Numero, row("NomeProduto"), row("FK_Iva"), row(Iva.Columns.IvaX), row("QuantidadeRequisitada"),
                                     row("PrecoSemIva"), row("NotaCredito"), EntProdArm, NumCab,
                                                                row.Try(EncargoProduto.Columns.QuantidadeRequisitadaInicial, 0.0),
                                                row.Try(EncargoProduto.Columns.PrecoSemIvaInicial, 0.0),
                                                row.Try(EncargoProduto.Columns.Fk_IvaInicial, 0), 0.0, False))

            Next
        End Function

        ''' <summary>
        ''' Removes one product line and everything hanging off it, releasing the necessity-list
        ''' product it came from so it can be requisitioned again. The log user defaults to empty,
        ''' as when AnulaEncargo calls it.
        ''' </summary>
        Public Sub DeleteProdutoEncargo(IDProdutoEncargo As Integer, Optional UtilizadorLOG As String = "")
            'apaga lógicos comprometidos - regista log

            Dim EncargoProduto As New EncargoProduto(IDProdutoEncargo)

            ' A link of 0 means the line was entered directly, not taken from a necessity list, so
            ' there is nothing to release.
            If EncargoProduto.Fk_RelacaoNecessidadesProduto <> 0 Then
                Dim RelNecProd As New RelacaoNecessidadesProduto(EncargoProduto.Fk_RelacaoNecessidadesProduto)

                ' Clearing Fk_Requisicao frees the necessity product, and a closed necessity list
                ' is reopened because one of its products is pending again.
                If (Not RelNecProd.IsNew) Then
                    'apaga relação de necessidades
                    RelNecProd.Fk_Requisicao = 0
                    RelNecProd.Save(UtilizadorLOG)

                    'desencerra relacao necessidade
                    Dim relnec As New RelacaoNecessidade(RelNecProd.Fk_RelacaoNecessidade)
                    If (Not relnec.IsNew) AndAlso (relnec.EncerradaHasValue AndAlso relnec.Encerrada) Then
                        relnec.Encerrada = False
                        relnec.Save(UtilizadorLOG)
                    End If
                End If
            End If

            ' The stock entry ids are read before the ProdutoEntrada rows are deleted, since the
            ' warehouse entries are found through them; reversing the order would leave those
            ' entries behind.
            Dim LconsEntrada = InovarDal.DALSASE.DB.Select(ProdutoEntrada.Columns.Pk_ProdutoEntrada).From(ProdutoEntrada.Schema).Where(ProdutoEntrada.Columns.Fk_EncargoProduto).IsEqualTo(IDProdutoEncargo).ExecuteTypedList(Of Integer)()
            For Each NEnt In LconsEntrada
                SubSonic.ActiveRecord(Of EntradaProdutoArmazem).Delete(EntradaProdutoArmazem.Columns.Fk_ProdutoEntrada, NEnt)
            Next

            ' With id 0, deleting by foreign key would hit every ProdutoEntrada not tied to a
            ' product line, so that delete only runs for a real id.
            If IDProdutoEncargo <> 0 Then
                SubSonic.ActiveRecord(Of ProdutoEntrada).Delete(ProdutoEntrada.Columns.Fk_EncargoProduto, IDProdutoEncargo)
            End If
            ' The line is deleted by primary key before its rows in
            ' EncargoProdutoRelNecessidadesProduto, which are removed by foreign key just after.
            SubSonic.ActiveRecord(Of DALSASE.EncargoProduto).Delete(IDProdutoEncargo)

            Dim RelNecProd2 As New EncargoProdutoRelNecessidadesProduto(EncargoProdutoRelNecessidadesProduto.Columns.Fk_EncargoProduto, IDProdutoEncargo)
            SubSonic.ActiveRecord(Of EncargoProdutoRelNecessidadesProduto).Delete(EncargoProdutoRelNecessidadesProduto.Columns.Fk_EncargoProduto, IDProdutoEncargo)


        End Sub

    End Class
End Namespace
