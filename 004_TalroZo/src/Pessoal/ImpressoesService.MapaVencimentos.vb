' Builds a monthly salary map as a list of DataTables, one table per salary record of a school,
' year and month, optionally narrowed to one person and one funding source. Several SQL reads run
' up front: holiday and Christmas subsidy totals, non-zero allowances, non-zero deductions plus
' retroactive IRS differences and, from 2026, IRS detail rows, and per-person IRS rates. A first
' pass walks the records that have allowances and pairs the n-th allowance with the n-th deduction
' of the same record on one printed row. A second pass prints the remaining records with blank
' allowance and deduction columns. Every table is padded to at least four rows and gets month-name
' and funding-source columns before it is added to the result.
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing

Imports InovarDal
Imports InovarDal.DataBase
Imports InovarDal.TablesEnumerators
Imports InovarDal.DALCommon
Imports InovarDal.SubSonicHelper

Imports InovarDal.DALPESSOAL
Imports MembershipRolesProfiles

Imports System.Web

Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Number

Namespace Pessoal
Partial Public Class ImpressoesService

#Region " IMPRESSOES "

    ''' <summary>
    ''' Returns one DataTable per salary record. PKPessoal and FF act as filters only when non-zero,
    ''' and NomeMes is copied as given into each row's MesTexto column. EscolaMultiMoeda switches
    ''' the bank column from the person's Nib to IBAN/SWIFT text and lets deduction labels carry
    ''' their ObsVencDesconto reference. The PKPessoal argument is reassigned inside the first pass,
    ''' so its original value is saved in _PKPessoalFiltro. The list is empty when neither pass
    ''' finds a record.
    ''' </summary>
    Function ImprimirMapa030(ByVal IDEscola As Integer,
                             ByVal Ano As Integer,
                             ByVal Mes As Integer,
                             ByVal PKPessoal As Integer,
                             ByVal FF As Integer,
                             ByVal EscolaMultiMoeda As Boolean,
                             ByVal NomeMes As String) As List(Of DataTable)

        ' Scratch table reused for every record. It is cleared at the start of each iteration and
        ' copied before anything is added to _List, so the returned tables never share rows with
        ' it or with each other.
        Dim _DataTable As New DataTable

        Dim _List As New List(Of DataTable)

        Dim Util As New GLOBAL_.UtilService

        ' Holds the PK_Vencimento of every allowance row printed in the first pass. The
        ' second-pass query excludes these keys with NOT IN, so no record is printed by both
        ' passes.
        Dim _ListPK_Vencimento As New List(Of Integer)

        Dim _Query As String = ""

        ' Saves the caller's person filter, because PKPessoal is overwritten with each row's
        ' PK_Pessoal during the first pass. The second-pass query and its parameter must use this
        ' copy.
        Dim _PKPessoalFiltro As Integer = PKPessoal

        ' Both IRS flags depend only on Ano and Mes and are computed once. They decide how IRS
        ' deduction labels are suffixed and whether the extra IRS checks below run.
        Dim ExisteIRSAposJunho2023 As Boolean = UtilVencimentosService.checkIRSAposJunho2023(Ano, Mes)

        Dim ExisteIRSAposNovembro2024 As Boolean = UtilVencimentosService.checkIRSAposNovembro2024(Ano, Mes)

        ' The column order is a contract. Every Rows.Add call below passes its 19 values by
        ' position in exactly this order, so adding, removing or reordering a column means
        ' updating each of those calls.
        With _DataTable
            .Columns.Add("Nome", GetType(String))
            .Columns.Add("NIF", GetType(String))
            .Columns.Add("Indice", GetType(String))
            .Columns.Add("VencimentoBase", GetType(Double))
            .Columns.Add("TipoAbono", GetType(String))
            .Columns.Add("ValorAbono", GetType(Double))
            .Columns.Add("TipoDesconto", GetType(String))
            .Columns.Add("ValorDesconto", GetType(Double))
            .Columns.Add("TotalReceber", GetType(Double))
            .Columns.Add("Observacoes", GetType(String))
            .Columns.Add("Processo", GetType(String))
            .Columns.Add("Horario", GetType(String))
            .Columns.Add("Vencimento", GetType(String))
            .Columns.Add("Categoria", GetType(String))
            .Columns.Add("NIB", GetType(String))
            .Columns.Add("SituacaoFiscal", GetType(String))
            .Columns.Add("TxIRS", GetType(String))
            .Columns.Add("PKPessoal", GetType(Integer))
            .Columns.Add("PKVencimento", GetType(Integer))
            .AcceptChanges()
        End With

        Dim _ListFichaServicoNaoTributavelClasseB As New List(Of String)

        ' Only before 2014 do allowance codes ND210 and D170 trigger the subsidy substitution in
        ' the first pass. From 2014 the list stays empty, so Contains is always false and every
        ' allowance prints as itself.
        If Ano < 2014 Then _ListFichaServicoNaoTributavelClasseB = {"ND210", "D170"}.ToList

        'CONSTROEM QUERIES
        _Query = _
            DB.Select(
                Vencimento.Columns.Pk_Vencimento,
                VencimentosSubFeriasNatal.Columns.TotalF,
                VencimentosSubFeriasNatal.Columns.TotalRF,
                VencimentosSubFeriasNatal.Columns.AlteracoesFacultF,
                VencimentosSubFeriasNatal.Columns.AlteracoesObrigF,
                VencimentosSubFeriasNatal.Columns.TotalN,
                VencimentosSubFeriasNatal.Columns.TotalRN,
                VencimentosSubFeriasNatal.Columns.AlteracoesFacultN,
                VencimentosSubFeriasNatal.Columns.AlteracoesObrigN,
                Vencimento.FonteFinanciamentoColumn.QualifiedName
                ).From(Vencimento.Schema).
                InnerJoin(VencimentosSubFeriasNatal.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).BuildSqlStatement

        ' Reads per-record holiday (F) and Christmas (N) subsidy totals. Conditions are appended
        ' as SQL text while the values go in as named parameters. The person and funding-source
        ' conditions are added only for non-zero arguments.
        _Query &= _
         " WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" & Vencimento.Columns.Mes & " = @Mes) "

        If PKPessoal <> 0 Then _Query &= "AND (" & Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) "

        If FF <> 0 Then _Query &= "AND (" & Vencimento.Columns.FonteFinanciamento & " = @FF) "

        ' Each query result is wrapped in its own DataSet and read back later as Tables(0).
        Dim _DataSetSubsidios As New DataSet

        ' All five parameters are supplied even when the matching condition was not appended, so
        ' the argument list stays the same whichever filters are active.
        _DataSetSubsidios.Tables.Add(
            SQL.Q(
                ConnString.SubsonicProviderHelpers.Pessoal,
                _Query,
                SQL.Parameter(Of Integer)("IDEscola", IDEscola),
                SQL.Parameter(Of Integer)("Ano", Ano),
                SQL.Parameter(Of Integer)("Mes", Mes),
                SQL.Parameter(Of Integer)("FF", FF),
                SQL.Parameter(Of Integer)("PKPessoal", PKPessoal)
                )
            ) 'OK

        'CONSTROEM QUERIES
        _Query =
            DB.Select(
                Vencimento.Columns.Pk_Vencimento,
                Tables.Vencimento & "." & Vencimento.Columns.Nome,
                Tables.Vencimento & "." & Vencimento.Columns.Indice,
                Vencimento.Columns.VencimentoBase,
                Vencimento.Columns.TotalReceber,
                Vencimento.Columns.Observacoes,
                DALPESSOAL.Pessoal.Columns.Cf,
                TabelaRubrica.Columns.Designacao,
                VencimentosAbono.Columns.Valor,
                Vencimento.Columns.HorarioSemanal,
                Vencimento.Columns.VencimentoHorario,
                DALPESSOAL.Pessoal.Columns.Numproc,
                DALPESSOAL.Pessoal.Columns.Nib,
                " CASE WHEN (ISNULL(" & Vencimento.CategoriaProfissionalVencColumn.QualifiedName & ",'') = '') THEN " & CategoriaProfissional.CategoriaColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI ELSE " & Vencimento.CategoriaProfissionalVencColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI END AS Categoria",
                EstadosCivi.Columns.Pk_EstadoCivil,
                DALPESSOAL.Pessoal.Columns.Numfil,
                DALPESSOAL.Pessoal.Columns.Numtit,
                Vencimento.Columns.TaxaIRSVencimento,
                TabelaRubrica.CodigoInternoColumn.QualifiedName,
                DALPESSOAL.Pessoal.NfildefColumn.QualifiedName,
                Vencimento.Columns.SitFiscal_EstadoCivil,
                Vencimento.Columns.SitFiscal_Titulares,
                Vencimento.Columns.SitFiscal_Dependentes,
                DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName,
                DALPESSOAL.Pessoal.IbanColumn.QualifiedName,
                DALPESSOAL.Pessoal.Swift_BicColumn.QualifiedName,
                DALPESSOAL.Pessoal.Iban_MultiMoedaColumn.QualifiedName,
                DALPESSOAL.Pessoal.Swift_Bic_MultiMoedaColumn.QualifiedName,
                Vencimento.FonteFinanciamentoColumn.QualifiedName,
                TabelaRubrica.TipoAbonoColumn.QualifiedName,
                TabelaRubrica.RetroactivoColumn.QualifiedName
                ).From(Vencimento.Schema).
                InnerJoin(VencimentosAbono.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).
                InnerJoin(TabelaRubrica.Pk_TabelaRubricaColumn, VencimentosAbono.Fk_AbonoColumn).
                InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).
                LeftOuterJoin(CategoriaProfissional.Pk_CategoriaProfissionalColumn, DALPESSOAL.Pessoal.Id_CategoriaColumn).
                LeftOuterJoin(EstadosCivi.Pk_EstadoCivilColumn, DALPESSOAL.Pessoal.Id_EstadoCivilColumn).BuildSqlStatement

        ' Allowance rows with a zero Valor are dropped. A record whose allowances are all zero
        ' therefore never enters the first pass and is printed by the second pass instead.
        _Query &= " WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" & Vencimento.Columns.Mes & " = @Mes) AND (" & VencimentosAbono.Columns.Valor & " <> 0) "

        If PKPessoal <> 0 Then _Query &= "AND (" & Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) "

        If FF <> 0 Then _Query &= "AND (" & Vencimento.Columns.FonteFinanciamento & " = @FF) "

        ' Sorting by name and then TipoAbono fixes the order in which a record's allowances fill
        ' its table rows.
        _Query &= "ORDER BY " & Tables.Vencimento & "." & Vencimento.Columns.Nome & ", " & TabelaRubrica.Columns.TipoAbono & " "

        Dim _DataSetAbonos As New DataSet

        _DataSetAbonos.Tables.Add(
            SQL.Q(
                ConnString.SubsonicProviderHelpers.Pessoal,
                _Query,
                SQL.Parameter(Of Integer)("IDEscola", IDEscola),
                SQL.Parameter(Of Integer)("Ano", Ano),
                SQL.Parameter(Of Integer)("Mes", Mes),
                SQL.Parameter(Of Integer)("FF", FF),
                SQL.Parameter(Of Integer)("PKPessoal", PKPessoal)
                )
            ) 'OK

        'DESCONTOS-----------------------------------------------------------------------
        Dim _QueryDesc As String

        'CONSTROEM QUERIES
        _QueryDesc =
            DB.Select(
                Vencimento.Columns.Pk_Vencimento,
                Tables.Vencimento & "." & Vencimento.Columns.Nome,
                Tables.Vencimento & "." & Vencimento.Columns.Indice,
                Vencimento.Columns.VencimentoBase,
                Vencimento.Columns.TotalReceber,
                Vencimento.Columns.Observacoes,
                DALPESSOAL.Pessoal.Columns.Cf,
                Desconto.Columns.DescontoX,
                VencimentosDesconto.Columns.Valor,
                DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName,
                "CASE WHEN (" & Desconto.Columns.TipoDesconto & " = 100) THEN '' ELSE " & VencimentosDesconto.Columns.ObsVencDesconto & " END AS ObsVencDesconto",
                Vencimento.FonteFinanciamentoColumn.QualifiedName,
                Desconto.OrdemColumn.QualifiedName).From(Vencimento.Schema).
                InnerJoin(VencimentosDesconto.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).
                InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).
                InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).BuildSqlStatement

        ' Deductions are also limited to non-zero values. The SQL CASE blanks ObsVencDesconto for
        ' TipoDesconto 100, so those labels never get a multi-currency reference appended.
        _QueryDesc &= " WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" & Vencimento.Columns.Mes & " = @Mes) AND (" & VencimentosDesconto.Columns.Valor & " <> 0) "

        If PKPessoal <> 0 Then _QueryDesc &= "AND (" & Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) "

        If FF <> 0 Then _QueryDesc &= "AND (" & Vencimento.Columns.FonteFinanciamento & " = @FF) "

        ' From 2026, rows for deduction key 3 are excluded from this read. The same year condition
        ' later appends the IRS detail query's rows to this table.
        If Ano >= 2026 Then
            _QueryDesc &= "AND (" & VencimentosDesconto.Fk_DescontoColumn.QualifiedName & " <> 3) "
        End If

        ' Each record's deductions are read back later with a Select that sorts by Ordem again.
        ' That second sort also places the appended IRS rows.
        _QueryDesc &= "ORDER BY " & Tables.Vencimento & "." & Vencimento.Columns.Nome & ", " & Desconto.Columns.Ordem & " "

        Dim _DataSetDesconto As New DataSet

        _DataSetDesconto.Tables.Add(
            SQL.Q(
                ConnString.SubsonicProviderHelpers.Pessoal,
                _QueryDesc,
                SQL.Parameter(Of Integer)("IDEscola", IDEscola),
                SQL.Parameter(Of Integer)("Ano", Ano),
                SQL.Parameter(Of Integer)("Mes", Mes),
                SQL.Parameter(Of Integer)("FF", FF),
                SQL.Parameter(Of Integer)("PKPessoal", PKPessoal)
                )
            )
        'OK

        'ABATIMENTO IRS Retroatividades
        _QueryDesc = "SELECT " & _
            Vencimento.Columns.Pk_Vencimento & ", " & _
            Vencimento.NomeColumn.QualifiedName & ", " & _
            Vencimento.IndiceColumn.QualifiedName & ", " & _
            Vencimento.VencimentoBaseColumn.QualifiedName & ", "

        ' The retroactive IRS differences are aliased to Desconto and Valor, the names the
        ' deduction table uses, and get the fixed label 'IRS_Retro'. They also carry the
        ' retroactive Mes and TaxaAplicadaIRSRetroativos.
        _QueryDesc &= _
            Vencimento.TotalReceberColumn.QualifiedName & ", " & _
            Vencimento.ObservacoesColumn.QualifiedName & ", " & _
            "'IRS_Retro' AS Desconto, " & _
            "IRSDiferenca AS Valor, " & _
            Vencimento.Fk_PessoalColumn.QualifiedName & ", " & _
            "'' AS ObsVencDesconto, " & _
            Vencimento.FonteFinanciamentoColumn.QualifiedName & ", " & _
            "VencimentosBaseRetroactivos.Mes, " & _
            "TaxaAplicadaIRSRetroativos "

        ' Joins each retroactive base entry to its VencimentosBase row and then to the owning
        ' salary record, so the school, year, month and filter conditions apply to that record.
        _QueryDesc &= "FROM VencimentosBaseRetroactivos inner join "
        _QueryDesc &= "VencimentosBase on PK_VencimentoBase = FK_VencimentoBase inner join "
        _QueryDesc &= "Vencimentos on pk_vencimento = fk_vencimento "

        ' Only non-zero IRSDiferenca rows are kept.
        _QueryDesc &= " WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) AND (IRSDiferenca <> 0) "

        If PKPessoal <> 0 Then _QueryDesc &= "AND (" & Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) "

        If FF <> 0 Then _QueryDesc &= "AND (" & Vencimento.Columns.FonteFinanciamento & " = @FF) "

        ' This table stands alone and is read only by the November 2024 check below.
        Dim _IRSRetroAbatimento As DataTable = SQL.Q(BdItem.Pessoal, _
                                                  _QueryDesc, _
                                                  SQL.Parameter(Of Integer)("IDEscola", IDEscola), _
                                                  SQL.Parameter(Of Integer)("Ano", Ano), _
                                                  SQL.Parameter(Of Integer)("Mes", Mes), _
                                                  SQL.Parameter(Of Integer)("FF", FF), _
                                                  SQL.Parameter(Of Integer)("PKPessoal", PKPessoal)
                                                  ) ' OK

        ' After the November 2024 cutoff, the deduction table and the retroactive IRS table go to
        ' CheckReciboVencimentoDescontosIRS. This runs before the first pass reads deductions, so
        ' any change it makes to the deduction table appears on the map.
        If ExisteIRSAposNovembro2024 Then
            Dim _serviceRec As New ImpressoesServiceNew2

            _serviceRec.CheckReciboVencimentoDescontosIRS(Ano, _DataSetDesconto.Tables(0), _IRSRetroAbatimento, False, False)
        End If

        '----------------------------------------------------------------------------------------
        '----------------------------------------------- 2025-07   NOVO IRS ---------------------
        '----------------------------------------------------------------------------------------

        If Ano >= 2026 Then
            ' From 2026 the IRS detail statement comes from GetQuery_P030_IRS_Detalhe, built from
            ' the same person and funding filters, and it receives the same named parameters.
            Dim _queryIRSDetalhe As String = New ImpressoesServiceNew().GetQuery_P030_IRS_Detalhe(PKPessoal, FF)

            Dim _irsDetalhe As DataTable = SQL.Q(
                        BdItem.Pessoal,
                        _queryIRSDetalhe,
                        SQL.Parameter(Of Integer)("IDEscola", IDEscola),
                        SQL.Parameter(Of Integer)("Ano", Ano),
                        SQL.Parameter(Of Integer)("Mes", Mes),
                        SQL.Parameter(Of Integer)("PKPessoal", PKPessoal),
                        SQL.Parameter(Of Integer)("FF", FF)
                        )

            ' Each appended IRS row takes the FonteFinanciamento of the first deduction row
            ' already read, or 0 when the deduction table is empty. The detail row's own value is
            ' not used.
            Dim _fonteFinanciamento As Integer = 0

            If _DataSetDesconto.Tables(0).Rows.Count > 0 Then
                _fonteFinanciamento = DataRows.Try(_DataSetDesconto.Tables(0).Rows(0), "FonteFinanciamento", 0)
            End If

            For Each rowIRS As DataRow In _irsDetalhe.Rows
                ' Rows.Add is positional, so these 13 values must follow the deduction query's
                ' column order: Pk_Vencimento, Nome, Indice, VencimentoBase, TotalReceber,
                ' Observacoes, Cf, Desconto, Valor, Pk_Pessoal, ObsVencDesconto,
                ' FonteFinanciamento, Ordem. Pk_Pessoal is the PKPessoal argument as passed, since
                ' it has not been reassigned yet.
                _DataSetDesconto.Tables(0).Rows.Add(
                    DataRows.Try(rowIRS, "PK_Vencimento", CInt(0)),
                    DataRows.Try(rowIRS, "Nome", ""),
                    DataRows.Try(rowIRS, "Indice", CInt(0)),
                    DataRows.Try(rowIRS, "VencimentoBase", CDbl(0)),
                    DataRows.Try(rowIRS, "TotalReceber", CDbl(0)),
                    DataRows.Try(rowIRS, "Observacoes", ""),
                    DataRows.Try(rowIRS, "Cf", CInt(0)),
                    DataRows.Try(rowIRS, "Desconto", ""),
                    DataRows.Try(rowIRS, "Valor", CDbl(0)),
                    PKPessoal,
                    DataRows.Try(rowIRS, "ObsVencDesconto", ""),
                    _fonteFinanciamento,
                    DataRows.Try(rowIRS, "Ordem", CInt(0))
                )
            Next
        End If

        'BLOCO TAXA IRS-----------
        Dim _QueryIRSTaxa As String

        'CONSTROEM QUERIES
        _QueryIRSTaxa =
            DB.Select(DALPESSOAL.Pessoal.Columns.Cf,
                      "MAX(" & Vencimento.Columns.TaxaIRSVencimento & ") AS Taxa, " &
                      "MAX(" & VencimentosDescontosIR.TaxaAplicadaCorrenteAnoColumn.QualifiedName & ") AS TaxaIRSDescontos, " &
                      "MAX(" & Vencimento.Columns.TaxaEfetivaMensalIRS & ") AS TaxaEfetivaMensal ").
                    From(Vencimento.Schema).
                    InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).
                    LeftOuterJoin(VencimentosDescontosIR.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).
                    BuildSqlStatement()

        ' Returns one row per CF with the largest configured IRS rate (Taxa), the largest applied
        ' current-year rate from the IR deduction details (TaxaIRSDescontos) and the largest
        ' monthly effective rate. The left join keeps people without IR deduction details, whose
        ' TaxaIRSDescontos is then null.
        _QueryIRSTaxa &= " WHERE (" & Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & Vencimento.MesColumn.QualifiedName & " = @Mes) "
        If PKPessoal <> 0 Then _QueryIRSTaxa &= "AND (" & Vencimento.Fk_PessoalColumn.QualifiedName & " = @PKPessoal) "
        If FF <> 0 Then _QueryIRSTaxa &= "AND (" & Vencimento.FonteFinanciamentoColumn.QualifiedName & " = @FF) "
        ' Grouping by CF alone means a person with several records this month gets a single rate
        ' row, which both passes look up by CF.
        _QueryIRSTaxa &= "GROUP BY " & DALPESSOAL.Pessoal.Columns.Cf & " "

        Dim _dsTaxaIRS As New DataSet
        _dsTaxaIRS.Tables.Add(
            SQL.Q(
                ConnString.SubsonicProviderHelpers.Pessoal,
                _QueryIRSTaxa,
                SQL.Parameter(Of Integer)("IDEscola", IDEscola),
                SQL.Parameter(Of Integer)("Ano", Ano),
                SQL.Parameter(Of Integer)("Mes", Mes),
                SQL.Parameter(Of Integer)("FF", FF),
                SQL.Parameter(Of Integer)("PKPessoal", PKPessoal)
                )
            ) 'OK

        Dim _ListPkVencimento As New List(Of Integer)

        ' The distinct keys of records with at least one non-zero allowance drive the first pass.
        ' Each key yields at most one output table.
        _ListPkVencimento = _DataSetAbonos.Tables(0).Distinct("Pk_Vencimento").ToList

        ' With no allowance rows, -1 is added so the loop still runs once. No row carries that
        ' key, so the scratch table stays empty and the iteration ends at Continue For without
        ' adding a table.
        If _ListPkVencimento.Count = 0 Then _ListPkVencimento.Add(-1)

        ' _year indexes _ListPkVencimento; each step handles one salary record.
        For _year As Integer = 0 To _ListPkVencimento.Count - 1

            Dim _VencimentoBase As Double = 0
            Dim _Total As Double = 0
            Dim _QtdDesc As Integer = 0

            Dim _ListRowsDesc As New List(Of DataRow)
            ' _qtdLinhas is the index of the next deduction to print. Each allowance row uses one,
            ' a second subsidy row uses one more, and the loop after the allowances prints
            ' whatever is left.
            Dim _qtdLinhas As Integer = 0

            _DataTable.Rows.Clear()

            ' Gets this record's deductions sorted by Ordem, including any IRS detail rows
            ' appended above. Their position decides which allowance row each one is printed
            ' beside.
            Dim _rowsDesconto As DataRow() = _DataSetDesconto.Tables(0).Select("PK_Vencimento = " & _ListPkVencimento(_year) & "", "Ordem ASC")

            For Each _rowDesconto In _rowsDesconto
                _ListRowsDesc.Add(_rowDesconto)
                ' PKPessoal is overwritten with each row's person key. The allowance loop
                ' overwrites it again, and its value after that loop fills the PKPessoal column of
                ' the leftover and padding rows.
                PKPessoal = DataRows.Try(_rowDesconto, "PK_Pessoal", 0)
            Next

            ' These values are set from each allowance row and kept after the loop. Leftover
            ' deduction rows and padding rows therefore repeat the header data of the record's
            ' last allowance row.
            Dim _Nome As String = ""
            Dim _CF As String = ""
            Dim _Indice As String = ""
            Dim _VencimentoBaseMes As Double = 0
            Dim _TotalReceber As Double = 0
            Dim _Observacao As String = ""
            Dim _VencimentoHorario As Double = 0
            Dim _NumProc As Integer = 0
            Dim _HorarioSemanal As Double = 0
            Dim _NIB As String = ""
            Dim _NIB_Importar As String = ""
            Dim _CategoriaProfissional As String = ""
            Dim _SitFisc As String = ""
            Dim _Dependentes As String = ""
            Dim _TaxaIRS As String = ""
            Dim _TaxaIRSEfetiva As String = ""
            Dim _FF As String = ""

            ' Gets this record's allowance rows in the query's name and TipoAbono order.
            Dim _rowsAbono As DataRow() = _DataSetAbonos.Tables(0).Select("PK_Vencimento = " & _ListPkVencimento(_year) & "")

            For Each _rowAbono As DataRow In _rowsAbono

                Dim _TipoAbono As String = ""
                Dim _ValorAbono As Double = 0

                Dim _TipoDesconto As String = ""
                Dim _ValorDesconto As Double = 0

                PKPessoal = DataRows.Try(_rowAbono, "PK_Pessoal", 0)

                _Nome = Util.TryGetValue(_rowAbono.Item("Nome"), "")
                _CF = Util.TryGetValue(_rowAbono.Item("CF"), "")
                _Indice = Util.TryGetValue(_rowAbono.Item("Indice"), "")
                _VencimentoBaseMes = Util.TryGetValue(_rowAbono.Item("VencimentoBase"), CDbl(0))

                _TipoAbono = Util.TryGetValue(_rowAbono.Item("Designacao"), "")

                ' After the November 2024 cutoff, an IRS-type allowance that is not flagged
                ' Retroactivo gets text from CheckReciboVencimentoRetroativosAltPosRemun appended
                ' to its label. That call is made for this record, year and month.
                If ExisteIRSAposNovembro2024 Then
                    If DataRows.Try(_rowAbono, "TipoAbono", CInt(0)) = TiposAbono.IRS Then
                        If DataRows.Try(Of Boolean)(_rowAbono, "Retroactivo", False) = False Then
                            _TipoAbono &= New ImpressoesServiceNew2().CheckReciboVencimentoRetroativosAltPosRemun(_ListPkVencimento(_year), Ano, Mes)
                        End If
                    End If
                End If

                ' The allowance's own value is printed unless the subsidy substitution below
                ' replaces it.
                _ValorAbono = Util.TryGetValue(_rowAbono.Item("Valor"), CDbl(0))

                _Observacao = Util.TryGetValue(_rowAbono.Item("Observacoes"), "")

                _TotalReceber = Util.TryGetValue(_rowAbono.Item("TotalReceber"), CDbl(0))

                _NumProc = Util.TryGetValue(_rowAbono.Item("NumProc"), CInt(0))

                _HorarioSemanal = Util.TryGetValue(_rowAbono.Item("HorarioSemanal"), CDbl(0))

                _VencimentoHorario = Util.TryGetValue(_rowAbono.Item("VencimentoHorario"), CDbl(0))

                _NIB_Importar = Util.TryGetValue(_rowAbono.Item("Nib"), "")

                ' _NIB starts as the Nib field and is replaced below only for multi-currency
                ' schools.
                _NIB = _NIB_Importar

                ' Categoria comes from the SQL CASE: the category stored on the salary record, or
                ' the person's professional category when that is null or empty.
                _CategoriaProfissional = Util.TryGetValue(_rowAbono.Item("Categoria"), "")

                Dim _CodigoInterno As String = Util.TryGetValue(_rowAbono.Item("CodigoInterno"), "")

                Dim _IsSubFeriasNatal As Boolean = False

                ' Funding label, e.g. "FF2" for FonteFinanciamento 2, or "FF0" by default. The
                ' record's table gets the value from its last allowance row.
                _FF = "FF" & DataRows.Try(Of String)(_rowAbono, "FonteFinanciamento", "0")

                ' Multi-currency schools show IBAN and SWIFT/BIC, with the multi-currency account
                ' on a second line. An Iban A with Swift B plus a multi-currency C and D gives "A
                ' B", CRLF, "C D". With only the multi-currency account it is just "C D"; with
                ' neither it is empty.
                If EscolaMultiMoeda Then
                    'IBAN
                    _NIB = ""
                    Dim _Iban As String = DataRows.Try(Of String)(_rowAbono, "Iban", "")

                    Dim _Swift_Bic As String = DataRows.Try(Of String)(_rowAbono, "Swift_Bic", "")

                    Dim _Iban_MultiMoeda As String = DataRows.Try(Of String)(_rowAbono, "Iban_MultiMoeda", "")

                    Dim _Swift_Bic_MultiMoeda As String = DataRows.Try(Of String)(_rowAbono, "Swift_Bic_MultiMoeda", "")

                    If Trim(_Iban) <> "" Then
                        _NIB = _Iban & " " & _Swift_Bic
                    End If

                    If Trim(_Iban_MultiMoeda) <> "" Then
                        If Trim(_NIB) <> "" Then
                            _NIB &= vbCrLf
                        End If
                        _NIB &= _Iban_MultiMoeda & " " & _Swift_Bic_MultiMoeda
                    End If
                    ''''''''''''''''FIM----IBAN
                End If

                ' Before 2014, the subsidy substitution is skipped when the record already has an
                ' allowance coded D620, D630, ND720 or ND730, so such a record prints its
                ' allowances as they are.
                If Ano < 2014 And _DataSetAbonos.Tables(0).Select("PK_Vencimento = " & _ListPkVencimento(_year) & " AND CodigoInterno IN ('D620', 'D630', 'ND720', 'ND730')").Length > 0 Then _IsSubFeriasNatal = True

                'SitFiscal_EstadoCivil
                Dim _SitFiscal_EstadoCivil As String = DataRows.Try(Of String)(_rowAbono, "SitFiscal_EstadoCivil", "")

                Dim _SitFiscal_Titulares As Integer = DataRows.Try(_rowAbono, "SitFiscal_Titulares", CInt(0))

                Dim _SitFiscal_Dependentes As Integer = DataRows.Try(_rowAbono, "SitFiscal_Dependentes", CInt(0))

                ' Stored SitFiscal_* values take precedence. For example, "Casado" with 2 holders
                ' and 0 dependents gives "Casado / 2 Titular(es) / Sem Dependentes".
                If Trim(_SitFiscal_EstadoCivil) <> "" Then
                    _Dependentes = _SitFiscal_EstadoCivil & " / " & _SitFiscal_Titulares & " Titular(es)"

                    Select Case _SitFiscal_Dependentes
                        Case 0
                            _Dependentes &= " / Sem Dependentes"
                        Case Else
                            _Dependentes &= " / " & _SitFiscal_Dependentes & " Dependente(s)"
                    End Select
                Else

                    ' Without stored values, the text is rebuilt from the person's file.
                    ' Pk_EstadoCivil 1 or 5 prints as Casado(a) and any other value as Não
                    ' Casado(a). Dependents are NumFil plus Nfildef, e.g. 2 + 1 gives " / 3
                    ' Dependente(s)".
                    Dim EstadoCivil As String = ""
                    Select Case Util.TryGetValue(_rowAbono.Item("Pk_EstadoCivil"), CInt(0))
                        Case 1, 5
                            EstadoCivil &= "Casado(a)"
                        Case Else
                            EstadoCivil &= "Não Casado(a)"
                    End Select

                    _Dependentes = EstadoCivil & " / " & Util.TryGetValue(_rowAbono.Item("Numtit"), CInt(0)) & " Titular(es)"

                    Dim _qtdDependentes As Integer = DataRows.Try(_rowAbono, "NumFil", CInt(0)) + DataRows.Try(_rowAbono, "Nfildef", CInt(0))

                    Select Case _qtdDependentes
                        Case 0
                            _Dependentes &= " / Sem Dependentes"
                        Case Else
                            _Dependentes &= " / " & _qtdDependentes & " Dependente(s)"
                    End Select
                End If

                ' The numeric rates reset for each allowance row, but _TaxaIRS and _TaxaIRSEfetiva
                ' are declared per record and written only when non-zero. A row without a rate
                ' keeps the previous row's text within the same record.
                Dim _TaxaIRSPercentagem As Double = 0
                Dim _TaxaEfetivaPercentagem As Double = 0

                ' The CF goes unquoted into the Select filter, so it is compared as a value
                ' against the CF column. A blank CF skips the lookup and leaves both rates at
                ' zero.
                Dim rows = If(Trim(_CF) = "", Nothing, _dsTaxaIRS.Tables(0).Select("CF = " & _CF & "").FirstOrDefault)
                If rows IsNot Nothing Then
                    Dim _valorTaxa As Double = DataRows.Try(Of Double)(rows, "Taxa", CDbl(0))
                    _TaxaEfetivaPercentagem = DataRows.Try(Of Double)(rows, "TaxaEfetivaMensal", CDbl(0))

                    ' Limite
                    _TaxaIRSPercentagem = _valorTaxa
                    ' Taxa is the starting rate, and from 2021 a positive TaxaIRSDescontos
                    ' replaces it. For example, Taxa 0.15 with TaxaIRSDescontos 0.13 yields 0.13,
                    ' while a zero or missing TaxaIRSDescontos keeps 0.15.
                    Dim _valorTaxaDescontos As Double = DataRows.Try(Of Double)(rows, "TaxaIRSDescontos", CDbl(0))
                    If Ano >= 2021 Then
                        ' Efetiva
                        If _valorTaxaDescontos > 0 Then
                            _TaxaIRSPercentagem = _valorTaxaDescontos
                        End If
                    End If
                End If

                ' _TaxaIRSEfetiva comes from the chosen rate and _TaxaIRS from TaxaEfetivaMensal.
                ' Rates are fractions, so 0.1234 prints as "12.34 %", with the decimal separator
                ' of the current culture.
                If _TaxaIRSPercentagem <> 0 Then
                    _TaxaIRSEfetiva = Math.Round((_TaxaIRSPercentagem * 100), 2) & " %"
                End If

                If _TaxaEfetivaPercentagem <> 0 Then
                    _TaxaIRS = Math.Round((_TaxaEfetivaPercentagem * 100), 2) & " %"
                End If

                ' Pairs the next unused deduction with this allowance. Once deductions run out,
                ' the row keeps an empty label and a zero value. In multi-currency schools a
                ' non-blank ObsVencDesconto reference is appended to the label.
                If _ListRowsDesc.Count > _qtdLinhas Then
                    If _ListRowsDesc(_qtdLinhas).Item("Desconto") IsNot DBNull.Value Then

                        _TipoDesconto = CType(_ListRowsDesc(_qtdLinhas).Item("Desconto"), String)

                        If EscolaMultiMoeda Then
                            Dim _DescReferenciaMb As String = DataRows.Try(Of String)(_ListRowsDesc(_qtdLinhas), "ObsVencDesconto", "")
                            If Trim(_DescReferenciaMb) <> "" Then
                                _TipoDesconto &= " " & _DescReferenciaMb
                            End If
                        End If

                    End If
                    If _ListRowsDesc(_qtdLinhas).Item("Valor") IsNot DBNull.Value Then _ValorDesconto = CType(_ListRowsDesc(_qtdLinhas).Item("Valor"), Double)
                End If

                ' The counter advances even when no deduction was left, so the leftover loop
                ' starts after the last one used.
                _qtdLinhas += 1

                ' Marks this record as printed so the second pass skips it. The key is added once
                ' per allowance row, so it can repeat in the list.
                _ListPK_Vencimento.Add(Util.TryGetValue(_rowAbono.Item("PK_Vencimento"), CInt(0)))

                ' Rate suffixes are added only when the label is exactly "IRS", so a label already
                ' extended with a multi-currency reference gets none. After November 2024 only the
                ' applied rate is shown, and only when known, e.g. "IRS (Efet. 12.34 %)". Before
                ' that, both the applied and the limit rate are shown.
                If ExisteIRSAposJunho2023 Then
                    If _TipoDesconto = "IRS" Then
                        'LIMITE IRS
                        If ExisteIRSAposNovembro2024 Then
                            If _TaxaIRSEfetiva <> "" Then
                                _TipoDesconto &= " (Efet. " & _TaxaIRSEfetiva & ")"
                            End If
                        Else
                            _TipoDesconto &= " (Efet. " & _TaxaIRSEfetiva & " / Limite " & _TaxaIRS & ")"
                        End If
                    End If
                End If

                ' Classe B substitution, possible only before 2014: an ND210 or D170 allowance is
                ' replaced by the record's subsidy totals instead of its own value.
                If _ListFichaServicoNaoTributavelClasseB.Contains(_CodigoInterno) And _IsSubFeriasNatal = False Then ' Fevereiro' ficha classe B

                    Dim _ValorTotalSFerias As Double = 0
                    Dim _ValorTotalSNatal As Double = 0

                    ' Gets the record's subsidy rows read by the first query; their F and N totals
                    ' replace the allowance.
                    Dim _rowsSubsidios As DataRow() = _DataSetSubsidios.Tables(0).Select("PK_Vencimento = " & _ListPkVencimento(_year) & "")

                    For Each _RowSub As DataRow In _rowsSubsidios
                        Dim _TotalF As Double = Util.TryGetValue(_RowSub.Item("TotalF"), CDbl(0))
                        Dim _TotalRF As Double = Util.TryGetValue(_RowSub.Item("TotalRF"), CDbl(0))
                        Dim _TotalN As Double = Util.TryGetValue(_RowSub.Item("TotalN"), CDbl(0))
                        Dim _TotalRN As Double = Util.TryGetValue(_RowSub.Item("TotalRN"), CDbl(0))

                        ' Each subsidy total adds the normal and retroactive parts over all
                        ' subsidy rows of the record, rounding each sum to cents. For example,
                        ' TotalF 100.004 and TotalRF 20 add 120.00.
                        _ValorTotalSFerias += Math.Round(_TotalF + _TotalRF, 2)
                        _ValorTotalSNatal += Math.Round(_TotalN + _TotalRN, 2)

                    Next

                    ' Select Case True runs the first branch whose condition holds. Two non-zero
                    ' totals give two rows, one gives a single subsidy row, and two zeros let the
                    ' allowance print as itself.
                    Select Case True
                        Case _ValorTotalSFerias <> 0 And _ValorTotalSNatal <> 0
                            _DataTable.Rows.Add(_Nome, _CF, _Indice, _VencimentoBaseMes, "Subsídio de Férias", Math.Round(_ValorTotalSFerias, 2), _TipoDesconto, _ValorDesconto, _TotalReceber, _Observacao, _NumProc, _HorarioSemanal, _VencimentoHorario, _CategoriaProfissional, _NIB, _Dependentes, _TaxaIRSEfetiva, PKPessoal, _ListPkVencimento(_year))
                            ' The Christmas row takes the next deduction, so when both subsidies
                            ' print they use two deductions and the counter moves one extra step.
                            _TipoDesconto = ""
                            _ValorDesconto = 0
                            If _ListRowsDesc.Count > _qtdLinhas Then
                                If _ListRowsDesc(_qtdLinhas).Item("Desconto") IsNot DBNull.Value Then _TipoDesconto = CType(_ListRowsDesc(_qtdLinhas).Item("Desconto"), String)
                                If _ListRowsDesc(_qtdLinhas).Item("Valor") IsNot DBNull.Value Then _ValorDesconto = CType(_ListRowsDesc(_qtdLinhas).Item("Valor"), Double)
                            End If
                            _qtdLinhas += 1
                            _DataTable.Rows.Add(_Nome, _CF, _Indice, _VencimentoBaseMes, "Subsídio de Natal", Math.Round(_ValorTotalSNatal, 2), _TipoDesconto, _ValorDesconto, _TotalReceber, _Observacao, _NumProc, _HorarioSemanal, _VencimentoHorario, _CategoriaProfissional, _NIB, _Dependentes, _TaxaIRSEfetiva, PKPessoal, _ListPkVencimento(_year))
                        Case _ValorTotalSFerias <> 0
                            _DataTable.Rows.Add(_Nome, _CF, _Indice, _VencimentoBaseMes, "Subsídio de Férias", Math.Round(_ValorTotalSFerias, 2), _TipoDesconto, _ValorDesconto, _TotalReceber, _Observacao, _NumProc, _HorarioSemanal, _VencimentoHorario, _CategoriaProfissional, _NIB, _Dependentes, _TaxaIRSEfetiva, PKPessoal, _ListPkVencimento(_year))
                        Case _ValorTotalSNatal <> 0
                            _DataTable.Rows.Add(_Nome, _CF, _Indice, _VencimentoBaseMes, "Subsídio de Natal", Math.Round(_ValorTotalSNatal, 2), _TipoDesconto, _ValorDesconto, _TotalReceber, _Observacao, _NumProc, _HorarioSemanal, _VencimentoHorario, _CategoriaProfissional, _NIB, _Dependentes, _TaxaIRSEfetiva, PKPessoal, _ListPkVencimento(_year))
                        Case Else
                            ' Both totals are zero: the allowance prints with its own label and
                            ' value.
                            _DataTable.Rows.Add(_Nome, _CF, _Indice, _VencimentoBaseMes, _TipoAbono, _ValorAbono, _TipoDesconto, _ValorDesconto, _TotalReceber, _Observacao, _NumProc, _HorarioSemanal, _VencimentoHorario, _CategoriaProfissional, _NIB, _Dependentes, _TaxaIRSEfetiva, PKPessoal, _ListPkVencimento(_year))
                    End Select

                Else

                    ' Normal case: one row holding the allowance and its paired deduction.
                    _DataTable.Rows.Add(_Nome, _CF, _Indice, _VencimentoBaseMes, _TipoAbono, _ValorAbono, _TipoDesconto, _ValorDesconto, _TotalReceber, _Observacao, _NumProc, _HorarioSemanal, _VencimentoHorario, _CategoriaProfissional, _NIB, _Dependentes, _TaxaIRSEfetiva, PKPessoal, _ListPkVencimento(_year))

                End If

            Next


            ' Deductions left after all allowances go on rows with an empty allowance label and a
            ' zero value, reusing the last allowance row's header data. They follow the same
            ' multi-currency and IRS label rules as the paired deductions.
            For q As Integer = _qtdLinhas To _ListRowsDesc.Count - 1
                Dim _TipoDesconto As String = ""
                Dim _ValorDesconto As Double = 0

                If _ListRowsDesc(q).Item("Desconto") IsNot DBNull.Value Then
                    _TipoDesconto = CType(_ListRowsDesc(q).Item("Desconto"), String)

                    If EscolaMultiMoeda Then
                        Dim _DescReferenciaMb As String = DataRows.Try(Of String)(_ListRowsDesc(q), "ObsVencDesconto", "")
                        If Trim(_DescReferenciaMb) <> "" Then
                            _TipoDesconto &= " " & _DescReferenciaMb
                        End If
                    End If

                End If
                If _ListRowsDesc(q).Item("Valor") IsNot DBNull.Value Then _ValorDesconto = CType(_ListRowsDesc(q).Item("Valor"), Double)

                If ExisteIRSAposJunho2023 Then
                    If _TipoDesconto = "IRS" Then
                        'LIMITE IRS
                        If ExisteIRSAposNovembro2024 Then
                            _TipoDesconto &= " (Efet. " & _TaxaIRSEfetiva & ")"
                        Else
                            _TipoDesconto &= " (Efet. " & _TaxaIRSEfetiva & " / Limite " & _TaxaIRS & ")"
                        End If
                    End If
                End If

                ' TotalReceber and Observacoes repeat on these rows; only the padding rows below
                ' zero and blank them.
                _DataTable.Rows.Add(_Nome, _CF, _Indice, _VencimentoBaseMes, "", 0, _TipoDesconto, _ValorDesconto, _TotalReceber, _Observacao, _NumProc, _HorarioSemanal, _VencimentoHorario, _CategoriaProfissional, _NIB, _Dependentes, _TaxaIRSEfetiva, PKPessoal, _ListPkVencimento(_year))
            Next

            ' Happens only for the -1 placeholder, which matches no rows; no table is added.
            If _DataTable.Rows.Count = 0 Then Continue For

            Dim _qtd As Integer = _DataTable.Rows.Count

            ' Pads each table to at least four rows. With 1 data row the loop runs for 1, 2 and 3
            ' and adds three blanks; with 4 or more rows it adds none. Padding rows keep identity
            ' and bank data but have zero amounts and an empty Observacoes.
            For i As Integer = _qtd To 3
                _DataTable.Rows.Add(_Nome, _CF, _Indice, _VencimentoBaseMes, "", 0, "", 0, 0, "", _NumProc, _HorarioSemanal, _VencimentoHorario, _CategoriaProfissional, _NIB, _Dependentes, _TaxaIRSEfetiva, PKPessoal, _ListPkVencimento(_year))
            Next

            'TABELA DE RETORNO'
            Dim Clone As DataTable = New DataTable
            ' Copy duplicates schema and rows, so clearing the scratch table on the next iteration
            ' leaves this table intact. The two extra columns go only on the copy, which keeps the
            ' scratch layout fixed for the positional Rows.Add calls.
            Clone = _DataTable.Copy

            Clone.Columns.Add("MesTexto", GetType(String))
            Clone.Columns.Add("FF", GetType(String))

            ' Every row gets the same month name and the funding label of the record's last
            ' allowance row.
            For Each rowClone As DataRow In Clone.Rows
                rowClone("MesTexto") = NomeMes
                rowClone("FF") = _FF
            Next

            ' Marks all rows unchanged before the table is returned.
            Clone.AcceptChanges()

            _List.Add(Clone)

        Next

        Dim _QueryNoSF As String

        'CONSTROEM QUERIES
        _QueryNoSF =
            DB.Select(
                Vencimento.Columns.Pk_Vencimento,
                Tables.Vencimento & "." & Vencimento.Columns.Nome,
                Tables.Vencimento & "." & Vencimento.Columns.Indice,
                Vencimento.Columns.VencimentoBase,
                Vencimento.Columns.TotalReceber,
                Vencimento.Columns.Observacoes,
                DALPESSOAL.Pessoal.Columns.Cf,
                Vencimento.Columns.HorarioSemanal,
                Vencimento.Columns.VencimentoHorario,
                DALPESSOAL.Pessoal.Columns.Numproc,
                DALPESSOAL.Pessoal.Columns.Nib,
                " CASE WHEN (ISNULL(" & Vencimento.CategoriaProfissionalVencColumn.QualifiedName & ",'') = '') THEN " & CategoriaProfissional.CategoriaColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI ELSE " & Vencimento.CategoriaProfissionalVencColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI END AS Categoria",
                EstadosCivi.Columns.Pk_EstadoCivil,
                DALPESSOAL.Pessoal.Columns.Numfil,
                DALPESSOAL.Pessoal.Columns.Numtit,
                Vencimento.Columns.TaxaIRSVencimento,
                Vencimento.Columns.SitFiscal_EstadoCivil,
                Vencimento.Columns.SitFiscal_Titulares,
                Vencimento.Columns.SitFiscal_Dependentes,
                DALPESSOAL.Pessoal.NfildefColumn.QualifiedName,
                DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName,
                DALPESSOAL.Pessoal.IbanColumn.QualifiedName,
                DALPESSOAL.Pessoal.Swift_BicColumn.QualifiedName,
                DALPESSOAL.Pessoal.Iban_MultiMoedaColumn.QualifiedName,
                DALPESSOAL.Pessoal.Swift_Bic_MultiMoedaColumn.QualifiedName,
                Vencimento.FonteFinanciamentoColumn.QualifiedName) _
            .From(Vencimento.Schema).
            InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).
                LeftOuterJoin(CategoriaProfissional.Pk_CategoriaProfissionalColumn, DALPESSOAL.Pessoal.Id_CategoriaColumn).
            LeftOuterJoin(EstadosCivi.Pk_EstadoCivilColumn, DALPESSOAL.Pessoal.Id_EstadoCivilColumn).BuildSqlStatement

        ' Second pass: salary records matching the same school, month and filters that were not
        ' printed in the first pass, i.e. records without any non-zero allowance. The excluded
        ' keys are inlined as text by BuildIN rather than passed as parameters.
        _QueryNoSF &= " WHERE (" & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & Vencimento.Columns.Ano & " = @Ano) AND (" & Vencimento.Columns.Mes & " = @Mes) AND (" & Vencimento.Columns.Pk_Vencimento & " NOT IN " & GLOBAL_.UtilService.BuildIN(_ListPK_Vencimento, "") & ") "

        ' Uses the saved filter, because PKPessoal now holds the last person key seen in the first
        ' pass. The matching parameter below is also fed from _PKPessoalFiltro.
        If _PKPessoalFiltro <> 0 Then _QueryNoSF &= "AND (" & Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) "

        If FF <> 0 Then _QueryNoSF &= "AND (" & Vencimento.Columns.FonteFinanciamento & " = @FF) "

        _QueryNoSF &= "ORDER BY " & Tables.Vencimento & "." & Vencimento.Columns.Nome & " "

        Dim _DataSetNoSF As New DataSet

        _DataSetNoSF.Tables.Add(
            SQL.Q(
                ConnString.SubsonicProviderHelpers.Pessoal,
                _QueryNoSF,
                SQL.Parameter(Of Integer)("IDEscola", IDEscola),
                SQL.Parameter(Of Integer)("Ano", Ano),
                SQL.Parameter(Of Integer)("Mes", Mes),
                SQL.Parameter(Of Integer)("FF", FF),
                SQL.Parameter(Of Integer)("PKPessoal", _PKPessoalFiltro)
                )
            ) 'OK

        ' Each remaining record becomes its own table with one data row showing TotalReceber and
        ' no allowances or deductions.
        For Each _row As DataRow In _DataSetNoSF.Tables(0).Rows

            _DataTable.Rows.Clear()

            ' PK_Pessoal and PK_Vencimento come from this row, not from the first pass's
            ' variables.
            Dim PK_Vencimento As Integer = DataRows.Try(_row, "PK_Vencimento", 0)
            Dim PK_Pessoal As Integer = DataRows.Try(_row, "PK_Pessoal", 0)
            Dim _Nome As String = Util.TryGetValue(_row.Item("Nome"), "")
            Dim _CF As String = Util.TryGetValue(_row.Item("CF"), "")
            Dim _Indice As String = Util.TryGetValue(_row.Item("Indice"), "")
            Dim _VencimentoBaseMes As Double = Util.TryGetValue(_row.Item("VencimentoBase"), CDbl(0))
            Dim _Observacao As String = Util.TryGetValue(_row.Item("Observacoes"), "")
            Dim _TotalReceber As Double = Util.TryGetValue(_row.Item("TotalReceber"), CDbl(0))
            Dim _NumProc As Integer = Util.TryGetValue(_row.Item("NumProc"), CInt(0))
            Dim _HorarioSemanal As Double = Util.TryGetValue(_row.Item("HorarioSemanal"), CDbl(0))
            Dim _VencimentoHorario As Double = Util.TryGetValue(_row.Item("VencimentoHorario"), CDbl(0))
            Dim _NIB_Importar As String = Util.TryGetValue(_row.Item("Nib"), "")
            Dim _NIB As String = _NIB_Importar

            Dim _CategoriaProfissional As String = Util.TryGetValue(_row.Item("Categoria"), "")

            'SitFiscal_EstadoCivil
            Dim _SitFiscal_EstadoCivil As String = DataRows.Try(Of String)(_row, "SitFiscal_EstadoCivil", "")
            'SitFiscal_Titulares
            Dim _SitFiscal_Titulares As Integer = DataRows.Try(_row, "SitFiscal_Titulares", CInt(0))
            'SitFiscal_Dependentes
            Dim _SitFiscal_Dependentes As Integer = DataRows.Try(_row, "SitFiscal_Dependentes", CInt(0))

            Dim _Dependentes As String = ""

            ' The funding label, bank text and fiscal-situation text follow the same rules as in
            ' the first pass.
            Dim _FF As String = "FF" & DataRows.Try(Of String)(_row, "FonteFinanciamento", "0")

            If EscolaMultiMoeda Then
                'IBAN
                _NIB = ""
                Dim _Iban As String = DataRows.Try(Of String)(_row, "Iban", "")

                Dim _Swift_Bic As String = DataRows.Try(Of String)(_row, "Swift_Bic", "")

                Dim _Iban_MultiMoeda As String = DataRows.Try(Of String)(_row, "Iban_MultiMoeda", "")

                Dim _Swift_Bic_MultiMoeda As String = DataRows.Try(Of String)(_row, "Swift_Bic_MultiMoeda", "")

                If Trim(_Iban) <> "" Then
                    _NIB = _Iban & " " & _Swift_Bic
                End If

                If Trim(_Iban_MultiMoeda) <> "" Then
                    If Trim(_NIB) <> "" Then
                        _NIB &= vbCrLf
                    End If
                    _NIB &= _Iban_MultiMoeda & " " & _Swift_Bic_MultiMoeda
                End If
                ''''''''''''''''FIM----IBAN
            End If

            If Trim(_SitFiscal_EstadoCivil) <> "" Then
                _Dependentes = _SitFiscal_EstadoCivil & " / " & _SitFiscal_Titulares & " Titular(es)"

                Select Case _SitFiscal_Dependentes
                    Case 0
                        _Dependentes &= " / Sem Dependentes"
                    Case Else
                        _Dependentes &= " / " & _SitFiscal_Dependentes & " Dependente(s)"
                End Select
            Else

                Dim EstadoCivil As String = ""
                Select Case Util.TryGetValue(_row.Item("Pk_EstadoCivil"), CInt(0))
                    Case 1, 5
                        EstadoCivil &= "Casado(a)"
                    Case Else
                        EstadoCivil &= "Não Casado(a)"
                End Select

                _Dependentes = EstadoCivil & " / " & Util.TryGetValue(_row.Item("Numtit"), CInt(0)) & " Titular(es)"

                Dim _qtdDependentes As Integer = DataRows.Try(_row, "NumFil", CInt(0)) + DataRows.Try(_row, "Nfildef", CInt(0))

                Select Case _qtdDependentes
                    Case 0
                        _Dependentes &= " / Sem Dependentes"
                    Case Else
                        _Dependentes &= " / " & _qtdDependentes & " Dependente(s)"
                End Select
            End If

            ' The TxIRS column gets the Taxa or TaxaIRSDescontos rate chosen as in the first pass.
            ' TaxaEfetivaMensal is not read here, and no IRS label is built since there are no
            ' deduction rows.
            Dim _TaxaIRSPercentagem As Double = 0
            Dim _TaxaIRS As String = ""
            Dim rows = If(Trim(_CF) = "", Nothing, _dsTaxaIRS.Tables(0).Select("CF = " & _CF & "").FirstOrDefault)
            If rows IsNot Nothing Then
                Dim _valorTaxa As Double = DataRows.Try(Of Double)(rows, "Taxa", CDbl(0))
                ' Limite
                _TaxaIRSPercentagem = _valorTaxa
                Dim _valorTaxaDescontos As Double = DataRows.Try(Of Double)(rows, "TaxaIRSDescontos", CDbl(0))
                If Ano >= 2021 Then
                    ' Efetiva
                    If _valorTaxaDescontos > 0 Then
                        _TaxaIRSPercentagem = _valorTaxaDescontos
                    End If
                End If
            End If
            If _TaxaIRSPercentagem <> 0 Then
                _TaxaIRS = Math.Round((_TaxaIRSPercentagem * 100), 2) & " %"
            End If

            _DataTable.Rows.Add(_Nome, _CF, _Indice, _VencimentoBaseMes, "", 0, "", 0, _TotalReceber, _Observacao, _NumProc, _HorarioSemanal, _VencimentoHorario, _CategoriaProfissional, _NIB, _Dependentes, _TaxaIRS, PK_Pessoal, PK_Vencimento)

            Dim _qtd As Integer = _DataTable.Rows.Count

            ' With exactly one data row, this always adds three blank rows, so every second-pass
            ' table has four rows.
            For i As Integer = _qtd To 3
                _DataTable.Rows.Add(_Nome, _CF, _Indice, _VencimentoBaseMes, "", 0, "", 0, 0, "", _NumProc, _HorarioSemanal, _VencimentoHorario, _CategoriaProfissional, _NIB, _Dependentes, _TaxaIRS, PK_Pessoal, PK_Vencimento)
            Next

            'TABELA DE RETORNO'
            Dim _tabelaRetorno As DataTable = New DataTable
            ' Copied for the same reason as in the first pass: the scratch table is cleared again
            ' on the next row.
            _tabelaRetorno = _DataTable.Copy

            _tabelaRetorno.Columns.Add("MesTexto", GetType(String))
            _tabelaRetorno.Columns.Add("FF", GetType(String))

            For Each rowClone As DataRow In _tabelaRetorno.Rows
                rowClone("MesTexto") = NomeMes
                rowClone("FF") = _FF
            Next

            _tabelaRetorno.AcceptChanges()

            ' Second-pass tables are added after all first-pass tables, in the query's name order.
            _List.Add(_tabelaRetorno)


        Next


        ' The list holds first-pass tables followed by second-pass tables, and each table carries
        ' MesTexto and FF as its last two columns.
        Return _List

    End Function

#End Region

End Class 'ImpressoesService
End Namespace 'TalroZo.Pessoal
