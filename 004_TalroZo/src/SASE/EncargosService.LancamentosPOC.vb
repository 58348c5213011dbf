' Keeps charge records and their accounting (POC) entries consistent. Some methods only read: the
' latest extra-budget supplier and economic classification, a rounded total for a set of charges,
' and the date of the payment-authorization entry, looked up in the accounting table for the
' charge's year. The correction methods save the new funding fields on the charge first. They then
' read its existing entries, cancel them, and post new ones that reuse the old description and
' date. Reversal saves a copy of a charge linked back to the original, optionally posts it, syncs
' stock movements with the SIGE3 web service, and always writes a log entry.
Imports TalroZo.SIGE3WebServiceConn
Imports InovarDal.DALSASE
Imports System.Web.UI.WebControls
Imports Emprestimo.BLL
Imports InovarDal.SubSonicHelper
Imports Utils
Imports Ionic.Zip
Imports TalroZo.CredentialManagerService
Imports ContabilidadeDAL.DAL
Imports TalroZo.CredentialManagerService.CredentialManager
Imports Faturacao.BLL.Contab
Imports MilaLia.Utilizadores
Imports i9.Services
Imports i9.LogUtils
Imports GalmelioWsRestProxy
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsSASE

Namespace SASE
    Partial Public Class EncargosService

        ''' <summary>
        ''' Returns a two-element list, supplier id then economic classification id, taken from the
        ''' newest positive-valued extra-budget charge of the school and year; both stay 0 when no
        ''' charge matches.
        ''' </summary>
        Public Function GetUltimoFornecedorClassifEcon_ExtraOrcamental(ByVal IDEscola As Integer, ByVal AnoEconomico As Integer) As List(Of Integer)
            Dim ds As DataSet
            ' A VB array bound of 1 gives two zeroed slots, so indexes 0 and 1 below always exist.
            Dim fkFornClassEcon As List(Of Integer) = New Integer(1) {}.ToList()
            ds = DB.Select(Encargo.Columns.Fk_Fornecedor, Encargo.Columns.Fk_ClEconomica) _
            .From(Encargo.Schema) _
            .Where(Encargo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(Encargo.Columns.AnoEconomico).IsEqualTo(AnoEconomico) _
            .And(Encargo.Columns.ExtraOrcamental).IsEqualTo(1) _
            .And(Encargo.Columns.ValorTotalComIva).IsGreaterThan(0) _
            .OrderDesc(Encargo.Columns.Pk_Encargo) _
            .ExecuteDataSet

            ' Rows are ordered by descending primary key, so only the first row (the highest key)
            ' is read and the loop exits at once.
            For Each dr As DataRow In ds.Tables(0).Rows
                fkFornClassEcon(0) = dr.Try(Encargo.Columns.Fk_Fornecedor, 0)
                fkFornClassEcon(1) = dr.Try(Encargo.Columns.Fk_ClEconomica, 0)
                Exit For
            Next

            Return fkFornClassEcon

        End Function

        ''' <summary>
        ''' Sums ValorTotalComIva over the given charge ids that also match the funding source,
        ''' activity and economic classification, rounded to 2 decimals. For example, 10.004 + 5.003
        ''' gives 15.01.
        ''' </summary>
        Public Function GetValorTotalEncargosParaContabilidade(ByVal lpksEnc As List(Of Integer), ByVal FF As Integer, ByVal Ativ As Integer, ByVal FKClassifEcon As Integer) As Double

            ' FF, activity and classification are bound as parameters, while the id list is
            ' written straight into the IN clause by BuildIN.
            Dim strQueryValorEncargos As String = _
                DB.Select("SUM (" & Encargo.Columns.ValorTotalComIva & ") as ValorTotalComIva") _
                .From(Encargo.Schema).BuildSqlStatement() & " WHERE (" & Encargo.Columns.Ff & " = @FF) AND (" & Encargo.Columns.Atividade & " = @Ativ) AND (" & Encargo.Columns.Fk_ClEconomica & " = @FKClassifEcon) " & _
                " AND " & Encargo.Columns.Pk_Encargo & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(lpksEnc, "")

            Dim dtEncargos As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Sase, strQueryValorEncargos, MilaLia.Core.SQL.Parameter("FF", FF), _
                                                MilaLia.Core.SQL.Parameter("Ativ", Ativ), _
                                                MilaLia.Core.SQL.Parameter("FKClassifEcon", FKClassifEcon))
            DataTables.UnNullify(dtEncargos)

            ' An aggregate without GROUP BY returns a single row even when nothing matches, so the
            ' Try fallback of 0 is what covers an empty match; the row-count check only guards an
            ' empty table.
            Return If(dtEncargos.Rows.Count = 0, 0, GLOBAL_.UtilService.Arredonda(dtEncargos(0).Try(Of Double)("ValorTotalComIva", 0), 2))

        End Function

        ''' <summary>
        ''' Changes only the economic classification of an existing charge; an unknown id leaves
        ''' everything untouched.
        ''' </summary>
        Public Sub AtualizaIdClassificacaoEconomica(IdEnc As Integer, FkClEconomica As Integer, UtilizadorLog As String)

            Dim Enc = New Encargo(IdEnc)

            If Enc.IsNew Then Exit Sub

            Enc.Fk_ClEconomica = FkClEconomica

            Enc.Save(UtilizadorLog)

        End Sub

        ''' <summary>
        ''' Finds the date of the latest payment-authorization (RDFAUT) entry for a charge, using
        ''' 1900-01-01 as the "none" value when the id is 0 or no entry exists.
        ''' </summary>
        Public Function GetDataLancamentoPOCAutorizacaoPagamento(ByVal FKEncargo As Integer) As Date
            Dim tabItemsLancamentoPoc As ContabilidadeDAL.DAL.TabMLancPoc
            If FKEncargo = 0 Then Return New DateTime(1900, 1, 1)
            Dim objEncargo As New Encargo(FKEncargo)
            Dim anoEconomico = objEncargo.AnoEconomico
            ' Entries live in a table chosen by the charge's economic year, and its column names
            ' carry a prefix, so every column below is built as prefix plus name.
            tabItemsLancamentoPoc = ContabilidadeDAL.DAL.UtilsSNCService.GetTableNameLancamentosPOC(anoEconomico)
            Dim strFields As String = tabItemsLancamentoPoc._NomeTabelaPCampos
            ' TOP 1 together with ORDER BY NumeroLancamento DESC picks the most recently numbered
            ' authorization entry.
            Dim strQuery As String = ContabilidadeDAL.DALContab.DB.Select("TOP 1 " & strFields & "DataLancamento").From(tabItemsLancamentoPoc._NomeTabela).BuildSqlStatement()
            strQuery &= "WHERE " & strFields & "FK_EncargoSASE" & "= @FKEncargo "
            strQuery &= "AND " & strFields & "CodigoTipoLancamento" & " = '" & OrigemLancamento.RDFAUT & "' "
            strQuery &= "ORDER BY " & strFields & "NumeroLancamento" & " DESC"
            ' This query runs against the accounting database connection, not the charges one.
            Dim stringConnectionContabilidade As String = SubSonic.DataService.GetInstance("SubSonicProviderContabilidade").DefaultConnectionString
            Dim dt As DataTable = MilaLia.Core.SQL.Q(stringConnectionContabilidade, strQuery, MilaLia.Core.SQL.Parameter("FKEncargo", FKEncargo))
            If dt.Rows.Count = 0 Then Return New DateTime(1900, 1, 1)
            Return dt.Rows(0).Try("DataLancamento", New DateTime(1900, 1, 1))
        End Function

        ''' <summary>
        ''' Re-posts a charge's accounting entries after its folio, funding source, activity or
        ''' classification change. The charge is saved first, so it keeps the new values even when
        ''' there are no entries to redo.
        ''' </summary>
        Public Sub CorrigeFolioLancamentosPOC_Encargo(ByVal IdEncargo As Integer, ByVal Valor As Double, ByVal CodigoFornecedor As String, ByVal FkFolio As Integer, ByVal FkClEconomica As Integer, ByVal FF As String, ByVal Atividade As String, ByVal ClEconomica As String, ByVal UtilizadorLOG As String, ByVal DataPOC As Date)

            If IdEncargo = 0 Then Exit Sub
            Dim Enc = New Encargo(IdEncargo)

            If Enc.IsNew Then Exit Sub

            Enc.Fk_Folio = FkFolio

            Enc.Ff = FF

            Enc.Atividade = Atividade

            Enc.ClEconomica = ClEconomica

            Enc.Fk_ClEconomica = FkClEconomica

            Enc.Save(UtilizadorLOG)

            'Guarda contas POC do Lançamento
            Dim DTOenc As DTOEncargo = GetEncargo(Enc.Fk_Escola, IdEncargo)
            Dim SrvComunicacao As New ComunicacaoContabilidadeService
            Dim SrvContabilidade As New ContabilidadeDAL.DAL.ContasService
            ' Existing entries are looked up by the year of DataPOC, not by the charge's economic
            ' year.
            Dim ContasPOC_ExistentesEncargo As List(Of DTOLancamentoContaPOC) = SrvComunicacao.GetLancamentoContaPOCEncargos_SASE(Enc.Pk_Encargo, DataPOC.Year)
            ' A charge with no existing entries is never posted for the first time here.
            If ContasPOC_ExistentesEncargo.Count = 0 Then Exit Sub
            'Cancela Lancamento POC Existente
            SrvComunicacao.CancelLancamentoPOC_EncargosContabilidade(IdEncargo, {OrigemLancamento.RDF, OrigemLancamento.RDFTRANSFARM, OrigemLancamento.RDFLIBERTMONT, OrigemLancamento.RDFAUT, OrigemLancamento.RDFRELNEC, OrigemLancamento.ANALITICA, ContabilidadeDAL.OrigemLancamento.COMPROMENCERRAMENTOREQ.NomeReduzido, ContabilidadeDAL.OrigemLancamento.COMPROMENCERRAMENTO.NomeReduzido}.ToList(), UtilizadorLOG, DataPOC)

            ' The new entries reuse the description and date of the first old entry, so the
            ' correction does not move the posting date.
            Dim DescricaoLancamento As String = ContasPOC_ExistentesEncargo.FirstOrDefault._DescricaoLancamento
            Dim DataLancamento As Date = ContasPOC_ExistentesEncargo.FirstOrDefault._DataLancamento
            Dim NovosLancamentos As List(Of DTOLancamentoContaPOC) = SrvComunicacao.CreateLancamentoPOCEncargos(Enc.Fk_Escola, Enc.AnoEconomico, IdEncargo, DescricaoLancamento, DataLancamento, FF, ClEconomica, Atividade, Valor, Enc.Fk_Setor, CodigoFornecedor, FkClEconomica)

            ' Trims duplicate expense (class 6) accounts before saving; see the helper below.
            Check_CorrigeFolioLancamentosPOC_Encargo(NovosLancamentos, ContasPOC_ExistentesEncargo, "6")
            SrvComunicacao.GravaLancamentoContasPOC(0, IdEncargo, NovosLancamentos, Enc.Fk_Escola, Enc.AnoEconomico, DescricaoLancamento, UtilizadorLOG)
            SrvComunicacao.ProcessaGuardaContasAnaliticaEncargo(Enc.Fk_Escola, Enc.AnoEconomico, IdEncargo, Enc.Fk_Setor, NovosLancamentos, DataLancamento, UtilizadorLOG)

            ' The authorization entry is only rebuilt when one existed and the charge has a real
            ' authorization date; the charge's own date replaces the date found in accounting.
            Dim dtAutPag As Date = GetDataLancamentoPOCAutorizacaoPagamento(Enc.Pk_Encargo)
            If dtAutPag <> New DateTime(1900, 1, 1) And Enc.DataAutorizacaoPagamHasValue And Enc.DataAutorizacaoPagam <> New DateTime(1900, 1, 1) Then
                If dtAutPag <> Enc.DataAutorizacaoPagam Then
                    dtAutPag = Enc.DataAutorizacaoPagam
                End If
                Dim ListLancPocAutPagamAux As List(Of DTOLancamentoContaPOC) = SrvComunicacao.CreateLancamentoPOC_AutorizacaoPagamentoContab(Enc.AnoEconomico, Enc.Fk_Escola, Enc.Pk_Encargo, Enc.Fk_Setor, dtAutPag, Enc.NumeroRDF, Enc.Fk_Fornecedor, DTOenc.Nome_Fornecedor, Enc.ClEconomica, Enc.Ff, Enc.Atividade, CodigoFornecedor, Valor, FkClEconomica)
                If ListLancPocAutPagamAux.Count > 0 Then
                    SrvComunicacao.GravaLancamentoContasPOC(Enc.Fk_Escola, Enc.AnoEconomico, ListLancPocAutPagamAux, True, UtilizadorLOG)
                End If
            End If
        End Sub

        ''' <summary>
        ''' When more than one new entry falls under the Conta prefix, keeps only those whose
        ''' account, taken before "#" and with dots removed, is a leading match of an existing
        ''' entry's dot-stripped account. Example: new "62.1#a" and "63.2#b" with existing "62.1.5"
        ''' gives "621" and "632"; "6215" starts with "621", so "63.2#b" is removed. If no new entry
        ''' matches, all of them are kept.
        ''' </summary>
        Private Sub Check_CorrigeFolioLancamentosPOC_Encargo(ByVal NovosLancamentos As List(Of DTOLancamentoContaPOC), ByVal LancamentosExistentes As List(Of DTOLancamentoContaPOC), Conta As String)
            If NovosLancamentos.Where(Function(x) x._ContaPOC.StartsWith(Conta)).Count > 1 Then
                Dim ContasTemporarias As Boolean = False
                Dim LancamentosRemover As New List(Of DTOLancamentoContaPOC)
                For Each NovoLanc As DTOLancamentoContaPOC In NovosLancamentos.Where(Function(x) x._ContaPOC.StartsWith(Conta))
                    Dim ContaCompleta As String = NovoLanc._ContaPOC
                    Dim ListaPartes() As String = Split(ContaCompleta, "#")
                    Dim ContaPop9 = Replace(ListaPartes(0), ".", "")
                    ' Mid takes as many leading characters of the existing account as the
                    ' candidate has, so a shorter candidate matches any longer account that starts
                    ' with it.
                    If LancamentosExistentes.Exists(Function(x) x._ContaPOC.StartsWith(Conta) AndAlso Mid(Replace(x._ContaPOC, ".", ""), 1, ContaPop9.Length) = ContaPop9) Then
                        ContasTemporarias = True
                    Else
                        LancamentosRemover.Add(NovoLanc)
                    End If
                Next
                If ContasTemporarias AndAlso LancamentosRemover.Count > 0 Then
                    For Each LancRemover In LancamentosRemover
                        NovosLancamentos.Remove(LancRemover)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Extra-budget version of the correction. It reads entries by the charge's economic year,
        ''' cancels a shorter list of origins, and rebuilds only the extra-budget entries, with no
        ''' account trimming, analytic posting or authorization entry.
        ''' </summary>
        Public Sub CorrigeFolioLancamentosPOC_EncargoExtraOrcamental(ByVal IdEncargo As Integer, ByVal Valor As Double, ByVal CodigoFornecedor As String, ByVal FkFolio As Integer, ByVal FkClEconomica As Integer, ByVal FF As String, ByVal Atividade As String, ByVal ClEconomica As String, ByVal UtilizadorLOG As String)

            If IdEncargo = 0 Then Exit Sub
            Dim Enc = New Encargo(IdEncargo)

            If Enc.IsNew Then Exit Sub

            Enc.Fk_Folio = FkFolio

            Enc.Ff = FF

            Enc.Atividade = Atividade

            Enc.ClEconomica = ClEconomica

            Enc.Fk_ClEconomica = FkClEconomica

            Enc.Save(UtilizadorLOG)

            'Guarda contas POC do Lançamento
            Dim SrvComunicacao As New ComunicacaoContabilidadeService
            Dim SrvContabilidade As New ContabilidadeDAL.DAL.ContasService
            Dim ContasPOC_ExistentesEncargo As List(Of DTOLancamentoContaPOC) = SrvComunicacao.GetLancamentoContaPOCEncargos_SASE(Enc.Pk_Encargo, Enc.AnoEconomico)
            If ContasPOC_ExistentesEncargo.Count = 0 Then Exit Sub
            'Cancela Lancamento POC Existente
            SrvComunicacao.CancelLancamentoPOC_EncargosContabilidade(IdEncargo, {OrigemLancamento.RDF, OrigemLancamento.RDFTRANSFARM, OrigemLancamento.RDFLIBERTMONT, OrigemLancamento.RDFAUT, OrigemLancamento.RDFRELNEC, OrigemLancamento.ANALITICA}.ToList(), UtilizadorLOG, Date.MinValue)

            Dim DescricaoLancamento As String = ContasPOC_ExistentesEncargo.FirstOrDefault._DescricaoLancamento
            Dim DataLancamento As Date = ContasPOC_ExistentesEncargo.FirstOrDefault._DataLancamento
            Dim NovosLancamentos As List(Of DTOLancamentoContaPOC) = SrvComunicacao.CreateLancamentoPOC_Encargos_ExtraOrcamentalContab(Enc.AnoEconomico, Enc.Fk_Escola, IdEncargo, DataLancamento, Enc.Fk_Fornecedor, Valor, DescricaoLancamento)
            SrvComunicacao.GravaLancamentoContasPOC(0, IdEncargo, NovosLancamentos, Enc.Fk_Escola, Enc.AnoEconomico, DescricaoLancamento, UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' A charge counts as already reversed when some other charge stores its id in
        ''' Fk_EncargoEstornado.
        ''' </summary>
        Public Function checkEncargoJaEstornado(ByVal FKEncargo As Integer) As Boolean
            Dim Enc = New Encargo(Encargo.Columns.Fk_EncargoEstornado, FKEncargo)
            Return Not Enc.IsNew
        End Function

        ''' <summary>
        ''' Reverses a charge by saving the supplied DTO as a new charge linked to the original
        ''' through _FKEncargoEstornado. The DTO is changed in place and passed to the later steps.
        ''' </summary>
        Public Sub EstornarEncargo(ByVal PKEncargo As Integer, ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal DtoEncargo As DTOEncargo, ByVal dtoProdutosEncargo As List(Of DTOEncargoProduto), ByVal dtoContasP As List(Of DTOLancamentoContaPOC), ByVal dtoContasP9 As List(Of DTOLancamentoContaPOC), ByVal TemContabilidade As Boolean, ByVal UtilizadorLOG As String, ByVal dcProdutosInicial As Dictionary(Of Integer, List(Of Tuple(Of Integer, Double))), ByVal EnderecoIP As String, ByVal UrlSige3 As String)

            Dim Result As Integer = 0

            ' The key, the payment fields and the invoice fields are cleared before saving, so the
            ' copy carries none of the original's payment or invoice data.
            DtoEncargo.PK_Encargo = 0
            DtoEncargo.FK_FolhaCofreMovimento = 0
            DtoEncargo.Data_Pagamento = ""
            DtoEncargo.FK_TipoPagamento = 0
            DtoEncargo.Data_AutorizacaoPag = ""
            DtoEncargo.Numero_Fatura = ""
            DtoEncargo.Data_Fatura = ""
            DtoEncargo._FKEncargoEstornado = PKEncargo

            Dim FkEncargo As Integer = SaveEncargo(DtoEncargo, dtoProdutosEncargo, IDEscola, AnoEconomico, UtilizadorLOG)


            If TemContabilidade Then

                Dim SrvComunicacao As New ComunicacaoContabilidadeService
                ' The accounting calls need the id of the new charge, not the original one.
                DtoEncargo.PK_Encargo = FkEncargo
                SrvComunicacao.GravaEncargoContabilidade(DtoEncargo, IDEscola, AnoEconomico, UtilizadorLOG)

                If dtoContasP.Count > 0 Then
                    ' The entry description is "RDF Nº " plus the RDF number and supplier name.
                    Dim strConta As String = "RDF Nº " & DtoEncargo.Numero_RDF & " - " & DtoEncargo.Nome_Fornecedor
                    SrvComunicacao.GravaLancamentoContasPOC(0, FkEncargo, dtoContasP, IDEscola, AnoEconomico, strConta, UtilizadorLOG)
                End If

                'Grava Contas Analiticas Iva 
                If dtoContasP9.Count > 0 Then
                    ' Analytic entries are dated with the RDF date of the charge.
                    Dim dataLancamento As Date = DtoEncargo.Data_RDF
                    SrvComunicacao.ProcessaGuardaContasAnaliticaEncargo(IDEscola, AnoEconomico, FkEncargo, DtoEncargo.FK_Setor, dtoContasP, dataLancamento, UtilizadorLOG)
                End If
            End If

            ' Stock movements are synced only when a SIGE3 address is given. A failure there is
            ' logged and not rethrown, so the saved reversal and its entries stay in place.
            If Trim(UrlSige3) <> "" Then
                Dim Ws3 As BriteRix.Sige3ws36.SIGE3WebServiceSoapClient = Nothing
                Try
                    Ws3 = New Sige3Connection().OpenConnection(UrlSige3)
                    Dim MovEncPrdSrv As New MovimentoEncargoProdutoService(True, EnderecoIP, UtilizadorLOG)
                    MovEncPrdSrv.GereMovimentosEncargosProdutos(DtoEncargo, dtoProdutosEncargo, dcProdutosInicial, UtilizadorLOG, Ws3)

                Catch ex As Exception
                    Dim GalmelioSRV As New AuxiliosGalmelioService
                    GalmelioSRV.SaveLog("ESTORNOU ENCARGO - ERRO SIGE", PKEncargo, "", "Estornou o Encargo PK:" & PKEncargo & " com para o erro:" & ex.ToString & "", AnoEconomico, "", UtilizadorLOG)
                Finally
                    If Ws3 IsNot Nothing Then
                        Try
                            ' If Close throws, Abort still releases the client channel.
                            Ws3.Close()
                        Catch
                            Ws3.Abort()
                        End Try
                    End If
                End Try

            End If
            ' Written on every path, including after a SIGE3 error, and records both the original
            ' and the new charge ids.
            Dim GalmelioSRV1 As New AuxiliosGalmelioService
            GalmelioSRV1.SaveLog("ESTORNOU ENCARGO", PKEncargo, "", "Estornou o Encargo PK:" & PKEncargo & " com para o PK:" & FkEncargo & "", AnoEconomico, "", UtilizadorLOG)

        End Sub

    End Class
End Namespace
