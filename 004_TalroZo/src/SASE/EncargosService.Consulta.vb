' Loads encargo records from the SASE database and maps each row into a DTOEncargo. GetEncargo
' selects by a list of primary keys, GetEncargos by school and economic year, and
' GetEncargosDoNumeroRDF_Auxilio by school, year and RDF number, returning a reduced DTO with many
' fields zeroed or blank. The first three methods each fetch a supplier dictionary from
' FornecedoresService once per call and resolve each row's supplier name from it in memory.
' GetDicNumeroCompromisso and GetGrupoSetorDoEncargo are smaller lookups that return a
' key-to-commitment-number map and a single sector group string. Dates reach the DTO as strings,
' with "--" or "" standing in when the column is null.
Imports InovarDal
Imports MilaLia.Core
Imports TalroZo.DALDTOsSASE
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace SASE
    Partial Public Class EncargosService

        ''' <summary>
        ''' Returns one DTO for each encargo whose primary key is in LPKs, ordered by NumeroRDF.
        ''' Keys that match no row are skipped silently, so the result can be shorter than LPKs.
        ''' </summary>
        Public Function GetEncargo(IDEscola As Integer, LPKs As List(Of Integer)) As List(Of DTOEncargo)
            Dim ret As New List(Of DTOEncargo)
            ' An empty list would produce "IN ()", which is invalid SQL, so -1 is added to keep
            ' the clause well formed. This changes the caller's list, which will contain -1 after
            ' the call.
            If LPKs.Count = 0 Then LPKs.Add(-1)

            Dim Fservice As New GLOBAL_.FornecedoresService()
            ' The dictionary is built once before the loop, so supplier names cost no query per
            ' row. This method passes True as the second argument, while GetEncargos passes False.
            Dim DicFornecedores As Dictionary(Of Integer, DALDTOs.DTOFornecedor) = Fservice.GetDicionarioFornecedores(IDEscola, True)

            ' BuildSqlStatement returns the SELECT text without a WHERE clause, so the filter and
            ' ordering are added below as plain strings. Both joins are left outer joins, so an
            ' encargo with no sector or no cofre movement is still returned, with DescricaoSector
            ' and NumDoc null. The column list must keep the names the loop reads by string, such
            ' as "NumDoc" and "Observacoes".
            Dim StrSQL As String = DALSASE.DB.Select(DALSASE.Encargo.Columns.Pk_Encargo,
                                                DALSASE.Encargo.Columns.NumeroRequisicao,
                                                DALSASE.Encargo.Columns.CodigoRequisicao,
                                                DALSASE.Encargo.Columns.NumeroRDF,
                                                DALSASE.Encargo.Columns.CodigoRDF,
                                                DALSASE.Encargo.Columns.Fk_Fornecedor,
                                                DALSASE.Encargo.Columns.DataRequisicao,
                                                DALSASE.Encargo.Columns.DataRDF,
                                                DALSASE.Encargo.Columns.ValorTotalSemIva,
                                                DALSASE.Encargo.Columns.ValorTotalIva,
                                                DALSASE.Encargo.Columns.ValorTotalComIva,
                                                DALSASE.Encargo.Columns.Fk_Setor,
                                                DALSASE.Encargo.Columns.DataPagamento,
                                                DALSASE.Sector.Columns.DescricaoSector,
                                                DALSASE.Encargo.Columns.NumeroDeCompromisso,
                                                DALSASE.Encargo.Columns.DataDeCompromisso,
                                                DALSASE.Encargo.Columns.NumeroFatura,
                                                DALSASE.Encargo.Columns.Fk_FormaPagamento,
                                                DALSASE.Encargo.Columns.Fk_FolhaCofreMovimento,
                                                DALSASE.Encargo.Columns.NumAutorizacao,
                                                DALSASE.Encargo.Columns.Fk_ClEconomica,
                                                DALSASE.Encargo.Columns.ClEconomica,
                                                DALSASE.Encargo.Columns.Ff,
                                                DALSASE.Encargo.Columns.Atividade,
                                                DALSASE.FolhaCofreMovimento.NumDocColumn.QualifiedName,
                                                DALSASE.Encargo.Columns.DataAutorizacaoPagam,
                                                DALSASE.Encargo.Columns.Fk_RubricaColuna6,
                                                DALSASE.Encargo.Columns.ExtraOrcamental,
                                                DALSASE.Encargo.Columns.Fk_Folio,
                                                DALSASE.Encargo.Columns.Fk_EncargoEstornado,
                                                DALSASE.Encargo.Columns.NumExtraO,
                                                DALSASE.Encargo.Columns.ValorTotalSemIvaInicial,
                                                DALSASE.Encargo.Columns.ValorTotalIvaInicial,
                                                DALSASE.Encargo.Columns.ValorTotalComIvaInicial,
                                                DALSASE.Encargo.ObservacoesColumn.QualifiedName
                                  ).From(DALSASE.Encargo.Schema
                                  ).LeftOuterJoin(DALSASE.Sector.Pk_SectorColumn, DALSASE.Encargo.Fk_SetorColumn
                                  ).LeftOuterJoin(DALSASE.FolhaCofreMovimento.Pk_FolhaCofreMovimentoColumn, DALSASE.Encargo.Fk_FolhaCofreMovimentoColumn
                                  ).BuildSqlStatement()

            ' The keys are inlined through BuildIN instead of being bound as parameters, because
            ' the list length varies. The trailing space keeps the ORDER BY clause appended next
            ' from running into the closing parenthesis.
            StrSQL &= "WHERE (" & DALSASE.Encargo.Columns.Pk_Encargo & " IN " & GLOBAL_.UtilService.BuildIN(LPKs, "") & ") "
            StrSQL &= "ORDER BY " & DALSASE.Encargo.Columns.NumeroRDF & " "

            ' No parameters are passed because every value is already inlined in StrSQL.
            Dim DataT As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, StrSQL, SQL.EmptyParam)

            For Each row As DataRow In DataT.Rows
                ' Read by direct indexing with no DBNull check, which relies on the primary key
                ' never being null.
                Dim PK_Encargo As Integer = row("PK_Encargo")

                ' These defaults are what the DTO receives when the column is null. "--" marks a
                ' missing date, and NumDoc_ is passed as "..." whatever the row holds.
                Dim dataR As String = "--"
                Dim DataRDF As String = "--"
                Dim DataCompr As String = "--"
                ' This method never selects DataFatura, so DataPrev_ always stays "" here.
                ' GetEncargos fills the same slot from the invoice date.
                Dim DataPrev_ As String = ""
                Dim DataEntrega As String = "--"
                Dim NumDoc_ As String = "..."
                Dim DataAutorizacaoPagam As String = ""

                ' The date value is converted to String implicitly, so its text follows the
                ' current culture. DataAutorizacaoPagam below uses the explicit zero-padded
                ' day-month-year format instead.
                If row("DataRequisicao") IsNot DBNull.Value Then dataR = row("DataRequisicao")
                If row("DataRDF") IsNot DBNull.Value Then DataRDF = row("DataRDF")

                ' These reads go through DataRows.Try because the left join can leave the sector
                ' columns null and the supplier key can be null.
                Dim Fk_Setor As Integer = DataRows.Try(row, "Fk_Setor")
                Dim Fk_Fornecedor As Integer = DataRows.Try(row, "FK_Fornecedor")
                Dim DescriSetorArea As String = DataRows.Try(Of String)(row, "DescricaoSector", "")
                ' A supplier key missing from the dictionary gives an empty name, not an
                ' exception.
                Dim NomeF As String = If(DicFornecedores.ContainsKey(Fk_Fornecedor), DicFornecedores(Fk_Fornecedor).Nome_Fornecedor, "")

                ' The column constant and the string literals used elsewhere name the same result
                ' columns. Both work because DataRow lookups ignore case when no exact match
                ' exists.
                Dim NumCompromisso As Integer = DataRows.Try(row, DALSASE.Encargo.Columns.NumeroDeCompromisso)

                If Not row(DALSASE.Encargo.Columns.DataDeCompromisso) Is DBNull.Value Then
                    DataCompr = row(DALSASE.Encargo.Columns.DataDeCompromisso)
                End If

                If Not row("DataPagamento") Is DBNull.Value Then
                    DataEntrega = row("DataPagamento")
                End If

                ' The DBNull check runs first, so the 1900-01-01 fallback is only reached if
                ' DataRows.Try cannot read the value as a DateTime. A null column leaves the
                ' string empty.
                If Not row("DataAutorizacaoPagam") Is DBNull.Value Then DataAutorizacaoPagam = DataRows.Try(Of DateTime)(row, "DataAutorizacaoPagam", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded

                ' The arguments are positional and must follow the DTOEncargo constructor order
                ' exactly, because most neighbouring slots share the same type and a swap would
                ' not fail to compile. GetListaDocumentosEncargoSemOAnexo runs once per row, so
                ' its cost grows with the number of encargos returned. NumDoc from the joined
                ' movement table and the fixed NumDoc_ placeholder fill two separate slots.
                Dim dtoEncargo As New DTOEncargo(PK_Encargo,
                                               DataRows.Try(row, "NumeroRequisicao"),
                                               DataRows.Try(Of String)(row, "CodigoRequisicao", ""),
                                                DataRows.Try(row, "NumeroRDF"),
                                                DataRows.Try(Of String)(row, "CodigoRDF", ""),
                                                dataR, DataRDF, Fk_Fornecedor, NomeF,
                                                 DataRows.Try(Of Double)(row, "ValorTotalSemIva"),
                                                DataRows.Try(Of Double)(row, "ValorTotalIva"),
                                                DataRows.Try(Of Double)(row, "ValorTotalComIva"),
                                                DataRows.Try(row, "Fk_FolhaCofreMovimento"),
                                                DataRows.Try(row, "NumDoc"),
                                                DataPrev_,
                                                DataRows.Try(Of String)(row, "NumeroFatura", ""),
                                                DataRows.Try(row, "FK_FormaPagamento"),
                                                DataEntrega, NumDoc_, Fk_Setor, DescriSetorArea, NumCompromisso, DataCompr, GetListaDocumentosEncargoSemOAnexo(PK_Encargo),
                                                DataRows.Try(row, DALSASE.Encargo.Columns.Fk_ClEconomica),
                                                DataRows.Try(Of String)(row, DALSASE.Encargo.Columns.ClEconomica, ""),
                                                DataRows.Try(Of String)(row, DALSASE.Encargo.Columns.Ff, ""),
                                                DataRows.Try(Of String)(row, DALSASE.Encargo.Columns.Atividade, ""),
                                                DataRows.Try(row, DALSASE.Encargo.Columns.NumAutorizacao),
                                                DataAutorizacaoPagam,
                                                DataRows.Try(Of String)(row, "Observacoes", ""),
                                                DataRows.Try(row, DALSASE.Encargo.Columns.Fk_RubricaColuna6),
                                                DataRows.Try(Of Boolean)(row, DALSASE.Encargo.Columns.ExtraOrcamental),
                                                DataRows.Try(row, DALSASE.Encargo.Columns.Fk_Folio),
                                                DataRows.Try(row, DALSASE.Encargo.Columns.Fk_EncargoEstornado),
                                                DataRows.Try(row, DALSASE.Encargo.Columns.NumExtraO),
                                                DataRows.Try(Of Double)(row, DALSASE.Encargo.Columns.ValorTotalSemIvaInicial),
                                                DataRows.Try(Of Double)(row, DALSASE.Encargo.Columns.ValorTotalIvaInicial),
                                                DataRows.Try(Of Double)(row, DALSASE.Encargo.Columns.ValorTotalComIvaInicial))
                ret.Add(dtoEncargo)
            Next
            ' The result is empty when no key matches, including the case where only the -1
            ' sentinel was supplied.
            Return ret
        End Function

        ''' <summary>
        ''' Returns every encargo of one school in one economic year, ordered by NumeroRDF. Unlike
        ''' GetEncargo, the filter values are bound as parameters, and the invoice date is selected
        ''' to fill DataPrev_.
        ''' </summary>
        Public Function GetEncargos(IDEscola As Integer, AnoEconomico As Integer) As List(Of DTOEncargo)
            Dim Ret As New List(Of DTOEncargo)

            Dim Fservice As New GLOBAL_.FornecedoresService()
            ' False here, unlike the True passed in GetEncargo and GetEncargosDoNumeroRDF_Auxilio,
            ' so the supplier set used for names can differ between the two methods.
            Dim DicFornecedores As Dictionary(Of Integer, DALDTOs.DTOFornecedor) = Fservice.GetDicionarioFornecedores(IDEscola, False)

            ' This is the same column list and joins as GetEncargo, plus DataFatura. Observacoes
            ' is added by plain column name rather than qualified name, and the loop reads it back
            ' as "Observacoes" either way.
            Dim StrSQL As String = DALSASE.DB.Select(DALSASE.Encargo.Columns.Pk_Encargo,
                                                DALSASE.Encargo.Columns.NumeroRequisicao,
                                                DALSASE.Encargo.Columns.CodigoRequisicao,
                                                DALSASE.Encargo.Columns.NumeroRDF,
                                                DALSASE.Encargo.Columns.CodigoRDF,
                                                DALSASE.Encargo.Columns.Fk_Fornecedor,
                                                DALSASE.Encargo.Columns.DataRequisicao,
                                                DALSASE.Encargo.Columns.DataRDF,
                                                DALSASE.Encargo.Columns.ValorTotalSemIva,
                                                DALSASE.Encargo.Columns.ValorTotalIva,
                                                DALSASE.Encargo.Columns.ValorTotalComIva,
                                                DALSASE.Encargo.Columns.Fk_Setor,
                                                DALSASE.Encargo.Columns.DataPagamento,
                                                DALSASE.Sector.Columns.DescricaoSector,
                                                DALSASE.Encargo.Columns.NumeroDeCompromisso,
                                                DALSASE.Encargo.Columns.DataDeCompromisso,
                                                DALSASE.Encargo.Columns.NumeroFatura,
                                                DALSASE.Encargo.Columns.Fk_FormaPagamento,
                                                DALSASE.Encargo.Columns.Fk_FolhaCofreMovimento,
                                                DALSASE.Encargo.Columns.NumAutorizacao,
                                                DALSASE.Encargo.Columns.Fk_ClEconomica,
                                                DALSASE.Encargo.Columns.ClEconomica,
                                                DALSASE.Encargo.Columns.Ff,
                                                DALSASE.Encargo.Columns.Atividade,
                                                DALSASE.FolhaCofreMovimento.NumDocColumn.QualifiedName,
                                                DALSASE.Encargo.Columns.DataAutorizacaoPagam,
                                                DALSASE.Encargo.Columns.Fk_RubricaColuna6,
                                                DALSASE.Encargo.Columns.ExtraOrcamental,
                                                DALSASE.Encargo.Columns.Fk_Folio,
                                                DALSASE.Encargo.Columns.Fk_EncargoEstornado,
                                                DALSASE.Encargo.Columns.NumExtraO,
                                                DALSASE.Encargo.Columns.DataFatura,
                                                DALSASE.Encargo.Columns.Observacoes,
                                                DALSASE.Encargo.Columns.ValorTotalSemIvaInicial,
                                                DALSASE.Encargo.Columns.ValorTotalIvaInicial,
                                                DALSASE.Encargo.Columns.ValorTotalComIvaInicial
                                  ).From(DALSASE.Encargo.Schema
                                  ).LeftOuterJoin(DALSASE.Sector.Pk_SectorColumn, DALSASE.Encargo.Fk_SetorColumn
                                  ).LeftOuterJoin(DALSASE.FolhaCofreMovimento.Pk_FolhaCofreMovimentoColumn, DALSASE.Encargo.Fk_FolhaCofreMovimentoColumn
                                  ).BuildSqlStatement()

            ' The school and year are bound through @AnoEconomico and @IDEscola, so these names
            ' must match the SQL.Parameter names passed below. The trailing space separates this
            ' clause from the ORDER BY.
            StrSQL &= "WHERE (" & DALSASE.Encargo.Columns.AnoEconomico & " = @AnoEconomico ) AND (" & DALSASE.Encargo.Columns.Fk_Escola & "= @IDEscola ) "
            StrSQL &= "ORDER BY " & DALSASE.Encargo.Columns.NumeroRDF & " "

            ' Each SQL.Parameter name matches a placeholder in the WHERE clause above. A rename on
            ' one side only would break the query.
            Dim DataT As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, StrSQL, SQL.Parameter("AnoEconomico", AnoEconomico), SQL.Parameter("IDEscola", IDEscola))

            For Each row As DataRow In DataT.Rows
                Dim PK_Encargo As Integer = row("PK_Encargo")

                ' These are the same null defaults as in GetEncargo, but DataPrev_ can be replaced
                ' here by the invoice date.
                Dim dataR As String = "--"
                Dim DataRDF As String = "--"
                Dim DataCompr As String = "--"
                Dim DataPrev_ As String = ""
                Dim DataEntrega As String = "--"
                Dim NumDoc_ As String = "..."
                Dim DataAutorizacaoPagam As String = ""


                ' As in GetEncargo, these dates are converted implicitly to String and follow the
                ' current culture.
                If row("DataRequisicao") IsNot DBNull.Value Then dataR = row("DataRequisicao")
                If row("DataRDF") IsNot DBNull.Value Then DataRDF = row("DataRDF")

                Dim Fk_Setor As Integer = DataRows.Try(row, "Fk_Setor")
                Dim Fk_Fornecedor As Integer = DataRows.Try(row, "FK_Fornecedor")
                Dim DescriSetorArea As String = DataRows.Try(Of String)(row, "DescricaoSector", "")
                ' Suppliers excluded by the False flag resolve to an empty name.
                Dim NomeF As String = If(DicFornecedores.ContainsKey(Fk_Fornecedor), DicFornecedores(Fk_Fornecedor).Nome_Fornecedor, "")

                Dim NumCompromisso As Integer = DataRows.Try(row, DALSASE.Encargo.Columns.NumeroDeCompromisso)

                If Not row(DALSASE.Encargo.Columns.DataDeCompromisso) Is DBNull.Value Then
                    DataCompr = row(DALSASE.Encargo.Columns.DataDeCompromisso)
                End If

                If Not row("DataPagamento") Is DBNull.Value Then
                    DataEntrega = row("DataPagamento")
                End If

                ' CDate is used only after the DBNull check, so a null invoice date leaves
                ' DataPrev_ empty and never throws. The formatted day-month-year text then goes
                ' into the constructor slot GetEncargo leaves blank.
                If Not row(DALSASE.Encargo.Columns.DataFatura) Is DBNull.Value Then
                    DataPrev_ = CDate(row(DALSASE.Encargo.Columns.DataFatura)).To_ddmmyyyy_ZeroPadded
                End If

                ' This follows the same DBNull-first rule as GetEncargo, so an empty string means
                ' the authorisation date is null.
                If Not row("DataAutorizacaoPagam") Is DBNull.Value Then DataAutorizacaoPagam = DataRows.Try(Of DateTime)(row, "DataAutorizacaoPagam", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded

                ' The positional order is identical to GetEncargo, and the two calls must stay
                ' aligned with the same constructor. The only value that differs in practice is
                ' DataPrev_, which carries the invoice date here.
                Dim dtoEncargo As New DTOEncargo(PK_Encargo,
                                                 DataRows.Try(row, "NumeroRequisicao"),
                                                 DataRows.Try(Of String)(row, "CodigoRequisicao", ""),
                                                  DataRows.Try(row, "NumeroRDF"),
                                                  DataRows.Try(Of String)(row, "CodigoRDF", ""),
                                                  dataR, DataRDF, Fk_Fornecedor, NomeF,
                                                  DataRows.Try(Of Double)(row, "ValorTotalSemIva"),
                                                  DataRows.Try(Of Double)(row, "ValorTotalIva"),
                                                  DataRows.Try(Of Double)(row, "ValorTotalComIva"),
                                                  DataRows.Try(row, "Fk_FolhaCofreMovimento"),
                                                  DataRows.Try(row, "NumDoc"),
                                                  DataPrev_,
                                                  DataRows.Try(Of String)(row, "NumeroFatura", ""),
                                                  DataRows.Try(row, "FK_FormaPagamento"),
                                                  DataEntrega, NumDoc_, Fk_Setor, DescriSetorArea, NumCompromisso, DataCompr, GetListaDocumentosEncargoSemOAnexo(PK_Encargo),
                                                  DataRows.Try(row, DALSASE.Encargo.Columns.Fk_ClEconomica),
                                                  DataRows.Try(Of String)(row, DALSASE.Encargo.Columns.ClEconomica, ""),
                                                  DataRows.Try(Of String)(row, DALSASE.Encargo.Columns.Ff, ""),
                                                  DataRows.Try(Of String)(row, DALSASE.Encargo.Columns.Atividade, ""),
                                                  DataRows.Try(row, DALSASE.Encargo.Columns.NumAutorizacao),
                                                  DataAutorizacaoPagam,
                                                  DataRows.Try(Of String)(row, "Observacoes", ""),
                                                  DataRows.Try(row, DALSASE.Encargo.Columns.Fk_RubricaColuna6),
                                                  DataRows.Try(Of Boolean)(row, DALSASE.Encargo.Columns.ExtraOrcamental),
                                                  DataRows.Try(row, DALSASE.Encargo.Columns.Fk_Folio),
                                                  DataRows.Try(row, DALSASE.Encargo.Columns.Fk_EncargoEstornado),
                                                  DataRows.Try(row, DALSASE.Encargo.Columns.NumExtraO),
                                                  DataRows.Try(Of Double)(row, DALSASE.Encargo.Columns.ValorTotalSemIvaInicial),
                                                  DataRows.Try(Of Double)(row, DALSASE.Encargo.Columns.ValorTotalIvaInicial),
                                                  DataRows.Try(Of Double)(row, DALSASE.Encargo.Columns.ValorTotalComIvaInicial))
                Ret.Add(dtoEncargo)
            Next
            ' Ordered by NumeroRDF as set in the SQL, and empty when the school has no encargos
            ' that year.
            Return Ret
        End Function

        ''' <summary>
        ''' Maps every encargo's primary key to its NumeroDeCompromisso, with no school or year
        ''' filter, so the result covers the whole table. Keys are primary keys, so duplicates
        ''' cannot occur.
        ''' </summary>
        Public Function GetDicNumeroCompromisso() As IDictionary(Of Integer, Integer)
            'Dic PK_Encargo --> NumeroDeCompromisso
            Dim SQL As SubSonic.SqlQuery = DALSASE.DB.Select(
                                            DALSASE.Encargo.Columns.Pk_Encargo,
                                            DALSASE.Encargo.Columns.NumeroDeCompromisso
                                        ).From(DALSASE.Encargo.Schema)

            ' The first table of the dataset is the only one the single SELECT produces.
            ' ToDictionary uses the key and value columns named here.
            Return SQL.ExecuteDataSet.Tables(0).ToDictionary(Of Integer, Integer)(DALSASE.Encargo.Columns.Pk_Encargo, DALSASE.Encargo.Columns.NumeroDeCompromisso)
        End Function

        ''' <summary>
        ''' Returns a lighter DTO for each encargo that shares one RDF number within a school and
        ''' year. Only the supplier, sector, commitment, classification and authorisation fields are
        ''' filled. Rows are ordered by commitment date, newest first, then by commitment number
        ''' descending.
        ''' </summary>
        Public Function GetEncargosDoNumeroRDF_Auxilio(IDEscola As Integer, AnoEconomico As Integer, NumeroRDF As Integer) As List(Of DTOEncargo)
            Dim ret As New List(Of DTOEncargo)

            Dim ServFornecedores As New GLOBAL_.FornecedoresService
            ' True is passed here, as in GetEncargo, so the supplier set matches that method.
            Dim DicFornecedores As Dictionary(Of Integer, DALDTOs.DTOFornecedor) = ServFornecedores.GetDicionarioFornecedores(IDEscola, True)

            Dim UtilServ As New UtilService
            ' Unlike the other queries, this one does not join FolhaCofreMovimento, and the
            ' filters go through SubSonic's Where and And, which bind the values rather than
            ' inlining them.
            Dim dataT As DataTable = DALSASE.DB.Select(
                                    DALSASE.Encargo.Columns.Pk_Encargo,
                                    DALSASE.Encargo.Columns.Fk_Fornecedor,
                                    DALSASE.Encargo.Columns.ValorTotalComIva,
                                    DALSASE.Encargo.Columns.Fk_Setor,
                                    DALSASE.Sector.Columns.DescricaoSector,
                                    DALSASE.Encargo.Columns.NumeroDeCompromisso,
                                    DALSASE.Encargo.Columns.DataDeCompromisso,
                                    DALSASE.Encargo.Columns.Fk_ClEconomica,
                                    DALSASE.Encargo.Columns.ClEconomica,
                                    DALSASE.Encargo.Columns.Ff,
                                    DALSASE.Encargo.Columns.Atividade,
                                    DALSASE.Encargo.Columns.NumAutorizacao,
                                    DALSASE.Encargo.Columns.DataAutorizacaoPagam,
                                    DALSASE.Encargo.Columns.Fk_RubricaColuna6,
                                    DALSASE.Encargo.Columns.ExtraOrcamental,
                                    DALSASE.Encargo.Columns.Fk_Folio,
                                    DALSASE.Encargo.Columns.Fk_EncargoEstornado,
                                    DALSASE.Encargo.Columns.NumExtraO,
                                    DALSASE.Encargo.Columns.ValorTotalSemIvaInicial,
                                    DALSASE.Encargo.Columns.ValorTotalIvaInicial,
                                    DALSASE.Encargo.Columns.ValorTotalComIvaInicial
                                  ).From(DALSASE.Encargo.Schema
                                  ).LeftOuterJoin(DALSASE.Sector.Pk_SectorColumn, DALSASE.Encargo.Fk_SetorColumn
                                  ).Where(DALSASE.Encargo.Columns.Fk_Escola).IsEqualTo(IDEscola
                                  ).And(DALSASE.Encargo.Columns.AnoEconomico).IsEqualTo(AnoEconomico
                                  ).And(DALSASE.Encargo.Columns.NumeroRDF).IsEqualTo(NumeroRDF
                                  ).OrderDesc(DALSASE.Encargo.Columns.DataDeCompromisso
                                  ).OrderDesc(DALSASE.Encargo.Columns.NumeroDeCompromisso
                                  ).ExecuteDataSet.Tables(0)

            dataT.UnNullify()

            ' The distinct sector keys are gathered so the abbreviations for all rows can be
            ' fetched in one call rather than once per row.
            Dim ListFk_Setores = dataT.Distinct("Fk_Setor").ToList
            ' The -1 sentinel keeps the list passed to GetAbreviaturasSetores non-empty when the
            ' RDF has no rows, mirroring the IN guard in GetEncargo.
            If ListFk_Setores.Count = 0 Then ListFk_Setores.Add(-1)

            'Dic_via PK_Setor,
            Dim DicVia = GetAbreviaturasSetores(ListFk_Setores)

            For Each row As DataRow In dataT.Rows
                ' This uses DataRows.Try instead of the direct cast the other two loops use.
                Dim PK_Encargo As Integer = DataRows.Try(row, "PK_Encargo")

                Dim NomeF As String = ""
                Dim DataCompr As String = "--"
                Dim DataAutorizacaoPagam As String = ""

                ' The null check comes before the dictionary lookup, because a DBNull key cannot
                ' match an Integer key. The row value is passed as an Object and converted
                ' implicitly for the lookup.
                If Not row("Fk_Fornecedor") Is DBNull.Value Then
                    If DicFornecedores.ContainsKey(row("FK_Fornecedor")) Then NomeF = DicFornecedores(row("Fk_Fornecedor")).Nome_Fornecedor
                End If

                Dim NumCompromisso As Integer = DataRows.Try(row, DALSASE.Encargo.Columns.NumeroDeCompromisso)

                ' The date is stored as the implicit string form of the column value, with "--"
                ' when it is null.
                If Not row(DALSASE.Encargo.Columns.DataDeCompromisso) Is DBNull.Value Then
                    DataCompr = row(DALSASE.Encargo.Columns.DataDeCompromisso)
                End If

                ' This follows the same DBNull-first rule as the other methods. The 1900 fallback
                ' only applies if the value cannot be read as a DateTime.
                If Not row(DALSASE.Encargo.Columns.DataAutorizacaoPagam) Is DBNull.Value Then
                    DataAutorizacaoPagam = DataRows.Try(Of DateTime)(row, DALSASE.Encargo.Columns.DataAutorizacaoPagam, New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
                End If

                ' The left join can leave the sector key null, which DataRows.Try absorbs.
                Dim Fk_Setor As Integer = DataRows.Try(row, "Fk_Setor")
                Dim DescriSetorArea As String = DataRows.Try(Of String)(row, "DescricaoSector", "")
                ' A sector abbreviation from DicVia takes precedence, and the joined
                ' DescricaoSector is only the fallback. For example, a row whose Fk_Setor appears
                ' in DicVia shows the abbreviation, while a sector missing from DicVia shows its
                ' full description.
                DescriSetorArea = If(DicVia.ContainsKey(DataRows.Try(row, "Fk_Setor")), DicVia(DataRows.Try(row, "Fk_Setor")), DescriSetorArea)

                ' Fields not selected by this query are passed as 0 or "", NumeroRDF comes from
                ' the parameter rather than the row, and the document list is Nothing instead of a
                ' lookup. Code using these DTOs must therefore cope with a Nothing list and zeroed
                ' totals, since only ValorTotalComIva and the initial totals are real.
                ret.Add(New DTOEncargo(PK_Encargo, 0, "", NumeroRDF, "", "", "", DataRows.Try(row, "FK_Fornecedor"),
                                           NomeF, 0, 0, DataRows.Try(Of Double)(row, "ValorTotalComIva"),
                                           0, 0, "",
                                           "", 0, "",
                                           "", Fk_Setor, DescriSetorArea, NumCompromisso, DataCompr, Nothing,
                                           DataRows.Try(row, DALSASE.Encargo.Columns.Fk_ClEconomica),
                                           DataRows.Try(Of String)(row, DALSASE.Encargo.Columns.ClEconomica, ""),
                                           DataRows.Try(Of String)(row, DALSASE.Encargo.Columns.Ff, ""),
                                           DataRows.Try(Of String)(row, DALSASE.Encargo.Columns.Atividade, ""),
                                           DataRows.Try(row, DALSASE.Encargo.Columns.NumAutorizacao),
                                           DataAutorizacaoPagam, "",
                                           DataRows.Try(row, DALSASE.Encargo.Columns.Fk_RubricaColuna6),
                                           DataRows.Try(Of Boolean)(row, DALSASE.Encargo.Columns.ExtraOrcamental),
                                           DataRows.Try(row, DALSASE.Encargo.Columns.Fk_Folio),
                                           DataRows.Try(row, DALSASE.Encargo.Columns.Fk_EncargoEstornado),
                                           DataRows.Try(row, DALSASE.Encargo.Columns.NumExtraO),
                                           DataRows.Try(Of Double)(row, DALSASE.Encargo.Columns.ValorTotalSemIvaInicial),
                                            DataRows.Try(Of Double)(row, DALSASE.Encargo.Columns.ValorTotalIvaInicial),
                                                DataRows.Try(Of Double)(row, DALSASE.Encargo.Columns.ValorTotalComIvaInicial)))
            Next

            ' The order is the descending commitment ordering set in the query.
            Return ret
        End Function

        ''' <summary>
        ''' Returns the GrupoSector of the first encargo found for a school, year and RDF number, or
        ''' "" when there is none. The inner join drops encargos with no matching sector.
        ''' </summary>
        Public Function GetGrupoSetorDoEncargo(IDEscola As Integer, AnoEconomico As Integer, NumeroDRF As Integer) As String
            ' No ordering is applied, so when several encargos share the RDF number with different
            ' sectors, the query does not determine which row comes first.
            Dim DS = DALSASE.DB.Select(
                        DALSASE.Sector.Columns.GrupoSector
                    ).From(DALSASE.Encargo.Schema
                    ).InnerJoin(DALSASE.Sector.Pk_SectorColumn, DALSASE.Encargo.Fk_SetorColumn
                    ).Where(DALSASE.Encargo.Columns.Fk_Escola).IsEqualTo(IDEscola
                    ).And(DALSASE.Encargo.Columns.AnoEconomico).IsEqualTo(AnoEconomico
                    ).And(DALSASE.Encargo.Columns.NumeroRDF).IsEqualTo(NumeroDRF
                    ).ExecuteDataSet

            ' Rows.Count is used as a Boolean, so any non-zero count is True and zero is False.
            If DS.Tables(0).Rows.Count Then
                ' A sector whose GrupoSector is null falls through to the empty-string return
                ' instead of returning DBNull.
                If DS.Tables(0).Rows(0).Item(0) IsNot DBNull.Value Then
                    Return DS.Tables(0).Rows(0).Item(0)
                End If
            End If

            ' This value is returned both when no row matches and when the group column is null,
            ' so callers cannot tell the two cases apart.
            Return ""
        End Function

    End Class
End Namespace
