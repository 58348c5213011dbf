' Reads charge (Encargo) records for one school and economic year from the SASE database and turns
' them into DTOEncargo objects or a sector description. GetSetorDoEncargo resolves one charge's
' sector through an inner join. GetEncargo builds its query with the fluent builder, resolves
' supplier names and attached-document lists in bulk before looping, and can keep only charges
' with no cash-sheet movement. GetEncargosComAutorizacaoPagamento builds only the SELECT with the
' builder, appends a parameterised WHERE by hand, and caches any supplier it has to fetch one by
' one. Both list methods render dates as zero-padded day/month/year text and use placeholder
' strings when a date is absent.
Imports InovarDal
Imports InovarDal.DALSASE
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsSASE

Namespace SASE
Partial Public Class EncargosService

    ''' <summary>
    ''' Looks up a charge by school, economic year and RDF number and returns its sector
    ''' description. The inner join means a charge without a matching sector returns no row, so the
    ''' result is "" just as for a missing charge. When several rows match, only the first is read,
    ''' and the query sets no order.
    ''' </summary>
    Public Function GetSetorDoEncargo(ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal NumeroDRF As Integer) As String

        Dim ds As DataSet = DB.Select(Sector.Columns.DescricaoSector).From(Encargo.Schema) _
            .InnerJoin(Sector.Pk_SectorColumn, Encargo.Fk_SetorColumn) _
            .Where(Encargo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
            .And(Encargo.Columns.AnoEconomico).IsEqualTo(AnoEconomico) _
            .And(Encargo.Columns.NumeroRDF).IsEqualTo(NumeroDRF) _
            .ExecuteDataSet
        ' The row count is used directly as a condition: VB converts any nonzero Integer to True,
        ' so this branch runs when at least one row exists.
        If ds.Tables(0).Rows.Count Then
            If ds.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
                ' The cell is an Object returned from a String function, so VB's implicit
                ' conversion produces the text.
                Return ds.Tables(0).Rows(0).Item(0)
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Retorna todos os encargos efetuados, por ordem descendente de data e de número de compromisso
    ''' </summary>
    Function GetEncargo(ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal PorPagar As Boolean) As List(Of DTOEncargo)

        ' Suppliers are loaded once into a dictionary keyed by supplier id, so the loop below does
        ' not query them per row.
        Dim dicFornecedores = (New GLOBAL_.FornecedoresService).GetDicionarioFornecedores(IDEscola, False)
        Dim UtilService = New GLOBAL_.UtilService

        Dim Lista As New List(Of DTOEncargo)

        ' Left outer joins keep charges that have no sector or no cash-sheet movement. The two
        ' descending orders (commitment date, then commitment number) become the order of the
        ' returned list, because rows are appended as they are read.
        Dim dtEncargos As DataTable = DB.Select(
                Encargo.Columns.Pk_Encargo,
                Encargo.Columns.NumeroRequisicao,
                Encargo.Columns.NumeroFatura,
                Encargo.Columns.CodigoRequisicao,
                Encargo.Columns.NumeroRDF,
                Encargo.Columns.CodigoRDF,
                Encargo.Columns.Fk_Fornecedor,
                Encargo.Columns.Fk_FolhaCofreMovimento,
                Encargo.Columns.DataRequisicao,
                Encargo.Columns.DataRDF,
                Encargo.Columns.ValorTotalSemIva,
                Encargo.Columns.ValorTotalIva,
                Encargo.Columns.ValorTotalComIva,
                Encargo.Columns.Fk_FormaPagamento,
                Encargo.Columns.DataPagamento,
                Encargo.Columns.DataFatura,
                Encargo.Columns.Fk_Setor,
                Sector.Columns.DescricaoSector,
                Encargo.Columns.NumeroDeCompromisso,
                Encargo.Columns.DataDeCompromisso,
                Encargo.Columns.Fk_FolhaCofre,
                FolhaCofreMovimento.Columns.NumDoc,
                Encargo.Columns.Observacoes,
                Encargo.Columns.Fk_ClEconomica,
                Encargo.Columns.ClEconomica,
                Encargo.Columns.DescrClEconomica,
                Encargo.Columns.Ff,
                Encargo.Columns.Atividade,
                Encargo.Columns.DataAutorizacaoPagam,
                Encargo.Columns.NumAutorizacao,
                Encargo.Columns.Fk_ClEconomica,
                Encargo.Columns.ClEconomica,
                Encargo.Columns.Atividade,
                Encargo.Columns.Ff,
                Encargo.Columns.Fk_RubricaColuna6,
                Encargo.Columns.ExtraOrcamental,
                Encargo.Columns.Fk_Folio,
                Encargo.Columns.Fk_EncargoEstornado,
                Encargo.Columns.NumExtraO,
                Encargo.Columns.ValorTotalSemIvaInicial,
                Encargo.Columns.ValorTotalIvaInicial,
                Encargo.Columns.ValorTotalComIvaInicial
                ).From(Encargo.Schema) _
                 .LeftOuterJoin(Sector.Pk_SectorColumn, Encargo.Fk_SetorColumn) _
                .LeftOuterJoin(FolhaCofreMovimento.Pk_FolhaCofreMovimentoColumn, Encargo.Fk_FolhaCofreMovimentoColumn) _
                .Where(Encargo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                .And(Encargo.Columns.AnoEconomico).IsEqualTo(AnoEconomico) _
                .OrderDesc(Encargo.Columns.DataDeCompromisso) _
                .OrderDesc(Encargo.Columns.NumeroDeCompromisso) _
                .ExecuteDataSet().Tables(0)

        dtEncargos.UnNullify

        ' Attachments are fetched in a single call for every distinct charge id in the table
        ' rather than per row. A row whose id cannot be read contributes 0.
        Dim dicDocumentosAnexos = GetListaAnexosCompromissos(dtEncargos.Select.Select(Function(x) x.Try("Pk_Encargo", 0)).Distinct.ToList)

        For Each ord As DataRow In dtEncargos.Rows

            ' The column is named "PK_Encargo" here but "Pk_Encargo" elsewhere. DataRow lookup by
            ' name falls back to a case-insensitive match, so both spellings resolve to the same
            ' column.
            Dim IdEncargo As Integer = ord.Item("PK_Encargo")

            ' Display defaults: "--" marks a missing requisition, RDF, payment or commitment date;
            ' invoice and authorization dates default to empty; "..." stands for a charge with no
            ' attachments.
            Dim sDataRequisicao As String = "--"
            Dim sDataAutorizacaoPagamento As String = ""
            Dim sDataRDF As String = "--"
            Dim sDataFatura As String = ""
            Dim sDataPagamento As String = "--"
            Dim sListaDocumentos As String = "..."
            Dim sFornecedor As String = ""
            Dim sDataCompromisso As String = "--"

            Dim IDFolhaCofreMovimento As Integer = 0
            If Not ord(Encargo.Columns.Fk_FolhaCofreMovimento) Is DBNull.Value Then
                IDFolhaCofreMovimento = CType(ord(Encargo.Columns.Fk_FolhaCofreMovimento), Integer)
            End If
            ' With PorPagar set, any charge already tied to a cash-sheet movement is skipped. For
            ' example, a row whose Fk_FolhaCofreMovimento is 57 is left out, and a null or 0 value
            ' keeps the row. With PorPagar False, every row is kept.
            If PorPagar = True And IDFolhaCofreMovimento <> 0 Then
                Continue For
            End If

            ' AndAlso stops a DBNull from reaching ContainsKey. A supplier id absent from the
            ' dictionary leaves the name empty.
            If ord("Fk_Fornecedor") IsNot DBNull.Value AndAlso _
                dicFornecedores.ContainsKey(ord("FK_Fornecedor")) Then
                sFornecedor = dicFornecedores(ord("Fk_Fornecedor")).Nome_Fornecedor
            End If
            If Not ord("DataRequisicao") Is DBNull.Value Then
                sDataRequisicao = ord("DataRequisicao").To_ddmmyyyy_ZeroPadded
            End If
            If Not ord("DataRDF") Is DBNull.Value Then
                sDataRDF = ord("DataRDF").To_ddmmyyyy_ZeroPadded
            End If
            If Not ord("DataFatura") Is DBNull.Value Then
                sDataFatura = ord("DataFatura").To_ddmmyyyy_ZeroPadded
            End If
            If Not ord("DataPagamento") Is DBNull.Value Then
                sDataPagamento = ord("DataPagamento").To_ddmmyyyy_ZeroPadded
            End If
            ' Despite its prefix, this holds the numeric commitment number, falling back to 0.
            Dim sNumeroDeCompromisso = ord.Try(Encargo.Columns.NumeroDeCompromisso, 0)
            If Not ord(Encargo.Columns.DataDeCompromisso) Is DBNull.Value Then
                ' The commitment date goes through VB's default Date-to-String conversion rather
                ' than To_ddmmyyyy_ZeroPadded. Its text therefore follows the current culture
                ' instead of the fixed format used for the other dates.
                sDataCompromisso = ord(Encargo.Columns.DataDeCompromisso)
            End If

            If Not ord(Encargo.Columns.DataAutorizacaoPagam) Is DBNull.Value Then
                ' This string is passed to the constructor, but the Data_AutorizacaoPag property
                ' is set again after construction, so that later value is what the DTO ends up
                ' holding.
                sDataAutorizacaoPagamento = ord.Try(Of DateTime)(Encargo.Columns.DataAutorizacaoPagam, New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
            End If

            Dim Fk_Setor = ord.Try("Fk_Setor", 0)
            Dim DescrSetor = ord.Try("DescricaoSector", "")

            ' BuildIN turns the charge's attachment entries from the bulk lookup into the text
            ' shown. Charges absent from the dictionary keep "...".
            If dicDocumentosAnexos.ContainsKey(IdEncargo) Then
                sListaDocumentos = UtilService.BuildIN(dicDocumentosAnexos(IdEncargo))
            End If

            ' The constructor is positional, so any added field must be inserted in the same order
            ' as its parameters. The direct CType casts raise InvalidCastException when a cell
            ' cannot convert, whereas the Try calls fall back to their given default.
            ' GetListaDocumentosEncargoSemOAnexo runs once for each charge kept.
            Dim e As New DTOEncargo(IdEncargo,
                                CType(ord("NumeroRequisicao"), Integer),
                                ord("CodigoRequisicao"),
                                CType(ord("NumeroRDF"), Integer),
                                ord("CodigoRDF"),
                                sDataRequisicao,
                                sDataRDF,
                                ord("FK_Fornecedor"),
                                sFornecedor,
                                CType(ord("ValorTotalSemIva"), Double),
                                CType(ord("ValorTotalIva"), Double),
                                CType(ord("ValorTotalComIva"), Double),
                                ord("FK_FolhaCofreMovimento"),
                                                ord.Try(Of Integer)("NumDoc", 0),
                                sDataFatura, ord("NumeroFatura"),
                                ord("Fk_FormaPagamento"),
                                sDataPagamento, sListaDocumentos, Fk_Setor, DescrSetor, sNumeroDeCompromisso, sDataCompromisso,
                                GetListaDocumentosEncargoSemOAnexo(IdEncargo), ord.Try(Encargo.Columns.Fk_ClEconomica, 0), ord.Try(Encargo.Columns.ClEconomica, ""),
                                ord.Try(Encargo.Columns.Ff, ""), ord.Try(Encargo.Columns.Atividade, ""), ord.Try(Encargo.Columns.NumAutorizacao, 0), sDataAutorizacaoPagamento, ord("Observacoes"), ord.Try(Encargo.Columns.Fk_RubricaColuna6, 0), ord.Try(Of Boolean)(Encargo.Columns.ExtraOrcamental, False), ord.Try(Encargo.Columns.Fk_Folio, 0), ord.Try(Encargo.Columns.Fk_EncargoEstornado, 0), ord.Try(Encargo.Columns.NumExtraO, 0),
                                ord.Try(Encargo.Columns.ValorTotalSemIvaInicial, CType(0, Double)),
                                ord.Try(Encargo.Columns.ValorTotalIvaInicial, CType(0, Double)),
                                ord.Try(Encargo.Columns.ValorTotalComIvaInicial, CType(0, Double))
                                )
            ' The authorization date is re-read with 1/1/1900 as the fallback for a null or
            ' unreadable value. That sentinel becomes "--", and any real date is formatted. This
            ' overrides the value passed to the constructor, so a null date shows "--" rather than
            ' "".
            Dim dataAutorizacao = ord.Try(Of DateTime)(Encargo.Columns.DataAutorizacaoPagam, New DateTime(1900, 1, 1))
            If dataAutorizacao = New DateTime(1900, 1, 1) Then
                e.Data_AutorizacaoPag = "--"
            Else
                e.Data_AutorizacaoPag = dataAutorizacao.To_ddmmyyyy_ZeroPadded
            End If
            ' Only rows that passed the PorPagar filter reach the list, and they keep the query's
            ' date and number order.
            Lista.Add(e)
        Next

        Return Lista
    End Function
    ''' <summary>
    ''' Retorna apenas os encargos (os que tem a DataAutorizacao especificada), em que o valor total com IVA é diferente de 0, ordenados por número de compromisso
    ''' Exemplo: Se quiserem os encargos com a dataAutorizacaoPagamento = 11/02/2019, então verificam se a encargo.dataAutorizacao = 11/02/2019 
    ''' </summary>
    Public Function GetEncargosComAutorizacaoPagamento(IDEscola As Integer, AnoEconomico As Integer, DataAutor As DateTime, SoExtraOrcamental As Boolean) As List(Of DTOEncargo)

        ' This dictionary is also written inside the loop, so suppliers fetched individually are
        ' remembered for later rows.
        Dim dicFornecedores As Dictionary(Of Integer, DTOFornecedor) = (New GLOBAL_.FornecedoresService).GetDicionarioFornecedores(IDEscola, True)
        Dim Lista As New List(Of DTOEncargo)
        Dim UtilService = New GLOBAL_.UtilService

        ' Only SELECT ... FROM is produced here, with no joins. The WHERE and ORDER BY are
        ' appended as text below, and because Sector is not joined, no sector description is
        ' available to this method.
        Dim sql As String = DB.Select(
                Encargo.Columns.Pk_Encargo, _
                Encargo.Columns.NumeroDeCompromisso, _
                Encargo.Columns.DataDeCompromisso, _
                Encargo.Columns.NumeroRequisicao, _
                Encargo.Columns.CodigoRequisicao, _
                Encargo.Columns.NumeroRDF, _
                Encargo.Columns.CodigoRDF, _
                Encargo.Columns.Fk_Fornecedor, _
                Encargo.Columns.DataRequisicao, _
                Encargo.Columns.DataRDF, _
                Encargo.Columns.Fk_Fornecedor, _
                Encargo.Columns.ValorTotalSemIva, _
                Encargo.Columns.ValorTotalIva, _
                Encargo.Columns.ValorTotalComIva, _
                Encargo.Columns.Fk_ClEconomica, _
                Encargo.Columns.Fk_FolhaCofre, _
                Encargo.Columns.DataFatura, _
                Encargo.Columns.NumeroFatura, _
                Encargo.Columns.ClEconomica, _
                Encargo.Columns.Fk_Setor, _
                Encargo.Columns.Fk_FormaPagamento, _
                Encargo.Columns.DataPagamento, _
                Encargo.Columns.DataAutorizacaoPagam, _
                Encargo.Columns.Observacoes, _
                Encargo.Columns.ClEconomica, _
                Encargo.Columns.Fk_ClEconomica, _
                Encargo.Columns.Ff, _
                Encargo.Columns.Atividade, _
                Encargo.Columns.NumAutorizacao, _
                Encargo.Columns.Fk_RubricaColuna6, _
                Encargo.Columns.ExtraOrcamental, _
                Encargo.Columns.Fk_Folio, _
                Encargo.Columns.Fk_EncargoEstornado, _
                Encargo.Columns.NumExtraO, _
                Encargo.Columns.ValorTotalSemIvaInicial, _
                Encargo.Columns.ValorTotalIvaInicial, _
                Encargo.Columns.ValorTotalComIvaInicial
                ).From(Encargo.Schema).BuildSqlStatement

        ' School and year are bound as parameters. The authorization-date test is SQL text
        ' produced by SQLDateEqual for DataAutor. Charges whose total with IVA is 0 are excluded
        ' in the query itself.
        sql += "WHERE " & "(" & Encargo.Columns.Fk_Escola & " = @IDEscola) AND " & "(" & Encargo.Columns.AnoEconomico & " = @AnoEconomico) AND " & "(" & Encargo.Columns.ValorTotalComIva & " <> 0) AND " & "(" & UtilService.SQLDateEqual(Encargo.Columns.DataAutorizacaoPagam, DataAutor) & ") "
        ' Ascending commitment number, so the returned list follows that order.
        sql += "Order BY " & Encargo.Columns.NumeroDeCompromisso

        ' The parameter names must match the @IDEscola and @AnoEconomico placeholders written into
        ' the WHERE text above.
        Dim dt = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, sql, Parameter("AnoEconomico", AnoEconomico), Parameter("IDEscola", IDEscola))
        ' 1/1/1900 is the fallback every Try below uses for a missing date. Comparing against it
        ' picks the placeholder, which differs per field: "" for commitment and invoice, "--" for
        ' requisition, RDF and authorization, and "---" for payment.
        Dim dataZero As DateTime = New DateTime(1900, 1, 1)


        For Each row As DataRow In dt.Rows

            Dim IdEncargo = row.Try(Encargo.Columns.Pk_Encargo, 0)
            Dim sNumCompromisso = 0
            Dim sListaDocumentos As String = "..."
            Dim sDataAutorizacaoPagamento As String = ""
            Dim sDataCompromisso As String = ""
            Dim NumeroDeCompromisso = row.Try(Encargo.Columns.NumeroDeCompromisso, 0)
            ' Example: a null DataDeCompromisso yields 1/1/1900, which equals dataZero, so
            ' sDataCompromisso stays "". A stored 05/03/2019 becomes its zero-padded text.
            Dim DataDeCompromisso = row.Try(Of DateTime)(Encargo.Columns.DataDeCompromisso, New DateTime(1900, 1, 1))
            If DataDeCompromisso = dataZero Then
                sDataCompromisso = ""
            Else
                sDataCompromisso = DataDeCompromisso.To_ddmmyyyy_ZeroPadded
            End If
            Dim DataRequisicao = row.Try(Of DateTime)(Encargo.Columns.DataRequisicao, New DateTime(1900, 1, 1))
            Dim sDataRequisicao = If(DataRequisicao = dataZero, "--", DataRequisicao.To_ddmmyyyy_ZeroPadded)
            Dim DataRDF = row.Try(Of Date)(Encargo.Columns.DataRDF, New DateTime(1900, 1, 1))
            Dim sDataRDF = If(DataRDF = dataZero, "--", DataRDF.To_ddmmyyyy_ZeroPadded)
            Dim DataFatura = row.Try(Of Date)(Encargo.Columns.DataFatura, New DateTime(1900, 1, 1))
            Dim sDataFatura = If(DataFatura = dataZero, "", DataFatura.To_ddmmyyyy_ZeroPadded)
            Dim DataPagamento = row.Try(Of Date)(Encargo.Columns.DataPagamento, New DateTime(1900, 1, 1))
            Dim sDataPagamento = If(DataPagamento = dataZero, "---", DataPagamento.To_ddmmyyyy_ZeroPadded)

            Dim ValorTotalSemIva = row.Try(Of Double)(Encargo.Columns.ValorTotalSemIva, 0.0)
            Dim ValorTotalIva = row.Try(Of Double)(Encargo.Columns.ValorTotalIva, 0.0)
            Dim ValorTotalComIva = row.Try(Of Double)(Encargo.Columns.ValorTotalComIva, 0.0)
            Dim DataAutorizacaoPagamento = row.Try(Of Date)(Encargo.Columns.DataAutorizacaoPagam, New DateTime(1900, 1, 1))
            Dim sDataAutorizacao = If(DataAutorizacaoPagamento = dataZero, "--", DataAutorizacaoPagamento.To_ddmmyyyy_ZeroPadded)
            Dim sClEconomica = row.Try(Of String)(Encargo.Columns.ClEconomica, "")

            Dim IdRequisicao = row.Try(Encargo.Columns.NumeroRequisicao, 0)
            Dim sCodrequisicao = row.Try(Of String)(Encargo.Columns.CodigoRequisicao, "")
            Dim IdRDF = row.Try(Encargo.Columns.NumeroRDF, 0)
            Dim sCodRDF = row.Try(Of String)(Encargo.Columns.CodigoRDF, "")
            Dim IDFornecedor = row.Try(Encargo.Columns.Fk_Fornecedor, 0)
            Dim IDFolhaCofre = row.Try(Encargo.Columns.Fk_FolhaCofre, 0)
            Dim sNumFatura = row.Try(Of String)(Encargo.Columns.NumeroFatura, "")
            Dim IDForma = row.Try(Encargo.Columns.Fk_FormaPagamento, 0)
            Dim Fk_Setor = row.Try(Encargo.Columns.Fk_Setor, 0)
            Dim sObservacoes = row.Try(Of String)(Encargo.Columns.Observacoes, "")
            Dim FK_ClEconomica = row.Try(Encargo.Columns.Fk_ClEconomica, 0)
            Dim sClassificacao = row.Try(Of String)(Encargo.Columns.ClEconomica, "")
            Dim sFF = row.Try(Of String)(Encargo.Columns.Ff, "")
            Dim sATIVIDADE = row.Try(Of String)(Encargo.Columns.Atividade, "")
            Dim IntNumAutoriz = row.Try(Encargo.Columns.NumAutorizacao, 0)
            Dim IdRubrica = row.Try(Encargo.Columns.Fk_RubricaColuna6, 0)
            Dim ExtraO = row.Try(Of Boolean)(Encargo.Columns.ExtraOrcamental, False)
            Dim FolioAssociado = row.Try(Encargo.Columns.Fk_Folio, 0)
            Dim NumExtraO = row.Try(Encargo.Columns.NumExtraO, 0)

            ' This is the authorization string given to the DTO. It stays "" when the column is
            ' DBNull, unlike sDataAutorizacao, which would show "--".
            If Not row(Encargo.Columns.DataAutorizacaoPagam) Is DBNull.Value Then
                sDataAutorizacaoPagamento = row.Try(Of DateTime)(Encargo.Columns.DataAutorizacaoPagam, New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
            End If

            ' The extra-budget filter is applied in code after the row is read, not in SQL. When
            ' SoExtraOrcamental is False, every row is kept.
            If SoExtraOrcamental = True And ExtraO = False Then
                Continue For
            End If

            Dim sFornecedor As String = ""
            ' The dictionary is checked first. On a miss, the supplier is fetched by id and added,
            ' so later rows with the same id hit the cache; for example, two rows for supplier 12
            ' cause one fetch. When the fetch returns nothing, the name stays "" and nothing is
            ' cached, so that id is fetched again on each later row.
            If dicFornecedores.ContainsKey(IDFornecedor) Then
                sFornecedor = dicFornecedores(IDFornecedor).Nome_Fornecedor
            Else
                Dim fornecedor = (New GLOBAL_.FornecedoresService).GetFornecedores(IDFornecedor)
                If fornecedor.Count > 0 Then
                    dicFornecedores.Add(IDFornecedor, fornecedor.Item(0))
                    sFornecedor = fornecedor.Item(0).Nome_Fornecedor
                End If
            End If
            ' Unlike GetEncargo, this passes NumDoc as 0, the sector description as the literal
            ' "Setor", an empty document list, and "..." as the attachment text, since no
            ' attachment lookup is made here.
            Dim e As New DTOEncargo(IdEncargo, IdRequisicao, sCodrequisicao, IdRDF, sCodRDF, sDataRequisicao, sDataRDF, IDFornecedor, sFornecedor, ValorTotalSemIva, ValorTotalIva, ValorTotalComIva, IDFolhaCofre, 0, sDataFatura, sNumFatura, IDForma, sDataPagamento, sListaDocumentos, Fk_Setor, "Setor", NumeroDeCompromisso, sDataCompromisso,
                    New List(Of DTODocumentosEncargo), FK_ClEconomica, sClassificacao, sFF, sATIVIDADE, IntNumAutoriz, sDataAutorizacaoPagamento, sObservacoes, IdRubrica, ExtraO, FolioAssociado, row.Try(Encargo.Columns.Fk_EncargoEstornado, 0), NumExtraO, row.Try(Encargo.Columns.ValorTotalSemIvaInicial, CType(0, Double)), row.Try(Encargo.Columns.ValorTotalIvaInicial, CType(0, Double)), row.Try(Encargo.Columns.ValorTotalComIvaInicial, CType(0, Double)))

            Lista.Add(e)
        Next
        ' Rows skipped by the extra-budget filter are simply absent; the rest keep the
        ' commitment-number order.
        Return Lista

    End Function


End Class
End Namespace
