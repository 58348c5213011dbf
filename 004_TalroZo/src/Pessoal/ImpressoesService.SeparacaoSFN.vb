' Builds printable receipt tables for one person's month, keeping abonos of types 3 and 33 apart
' from the rest so they can be printed separately. The function first loads several data sets for
' the given school, year, month, person and optional funding source: the type 3/33 abonos, the
' other abonos, the discounts, the retroactive IRS differences and the per-NIF IRS rates. It then
' walks each Vencimento that has other abonos and pairs abono rows with discount rows, one per
' line, in the shared dtRelatorio table. Each finished table is copied, tagged with the month text
' and funding source, and appended to the returned list. The same Vencimento's type 3/33 data then
' goes to GenerateReciboVencimento_SFN. Vencimentos with no other nonzero abono are read in a
' second pass and emitted as single-line tables padded to four rows.
Imports System.Data.SqlClient
Imports InovarDal
Imports MilaLia.Core
Imports SubSonic
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Conversions.Numeric
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Conversions

Namespace Pessoal

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Returns the receipt tables built here plus any that GenerateReciboVencimento_SFN appends
        ''' to the shared list. FF = 0 turns off the funding-source filter in every query. PKPessoal
        ''' is compared unconditionally in every query except the retroactive IRS one, so passing 0
        ''' there matches only Vencimento rows whose person key is 0. NomeMes is copied as-is into
        ''' MesTexto. EscolaMultiMoeda switches the bank column from NIB to IBAN/SWIFT pairs and
        ''' appends discount observations to discount names.
        ''' </summary>
        Function ImprimirMapa030ComSeparacaoSFN(IDEscola As Integer, Ano As Integer, Mes As Integer, PKPessoal As Integer, FF As Integer, EscolaMultiMoeda As Boolean, NomeMes As String) As List(Of DataTable)

            'Componente GLOBAL!
            Dim UtilService As New GLOBAL_.UtilService

            ' Reused for each query below; every assignment from DB.Select starts a new statement,
            ' and the WHERE, filter and ORDER BY text is then appended to it.
            Dim QueryString As String = ""
            ' Scratch table reused for every receipt: it is cleared before each Vencimento, copied
            ' when complete and cleared again, so the returned tables never share rows with it.
            Dim dtRelatorio As New DataTable
            ' Collects the result tables in build order; it is also handed to
            ' GenerateReciboVencimento_SFN right after each main receipt is added.
            Dim ListTabelas As New List(Of DataTable)

            ' Both period flags depend only on Ano and Mes, so they are computed once. The first
            ' decides whether IRS discount names get a rate suffix. The second picks the shorter
            ' suffix and enables the extra IRS calls on ImpressoesServiceNew2.
            Dim TemIRSAposJunho2023 = UtilVencimentosService.checkIRSAposJunho2023(Ano, Mes)
            Dim TemIRSAjustadoAposNovembro2024 = UtilVencimentosService.checkIRSAposNovembro2024(Ano, Mes)

            With dtRelatorio
                ' Column order is load-bearing: every Rows.Add below passes 17 values by position
                ' in exactly this order, so adding or moving a column means changing all those
                ' calls. TotalReceber is written as 0 on add and overwritten once a receipt's
                ' total is known.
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
                .AcceptChanges()
            End With


            'Query para ir buscar os recebimentos
            'Query para ir buscar os abonos 3
            QueryString = DALPESSOAL.DB.Select( _
            DALPESSOAL.Vencimento.Columns.Pk_Vencimento, _
            DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome, _
            DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Indice, _
            DALPESSOAL.Vencimento.Columns.VencimentoBase, _
            DALPESSOAL.Vencimento.Columns.TotalReceber, _
            DALPESSOAL.Vencimento.Columns.Observacoes, _
            DALPESSOAL.Pessoal.Columns.Cf, _
            DALPESSOAL.TabelaRubrica.Columns.Designacao, _
            DALPESSOAL.VencimentosAbono.Columns.Valor, _
            DALPESSOAL.Vencimento.Columns.HorarioSemanal, _
            DALPESSOAL.Vencimento.Columns.VencimentoHorario, _
            DALPESSOAL.Pessoal.Columns.Numproc, _
            DALPESSOAL.Pessoal.Columns.Nib, _
            " CASE WHEN (ISNULL(" & DALPESSOAL.Vencimento.CategoriaProfissionalVencColumn.QualifiedName & ",'') = '') THEN " & DALPESSOAL.CategoriaProfissional.CategoriaColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI ELSE " & DALPESSOAL.Vencimento.CategoriaProfissionalVencColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI END AS Categoria", _
            DALPESSOAL.EstadosCivi.Columns.Pk_EstadoCivil, _
            DALPESSOAL.Pessoal.Columns.Numfil, _
            DALPESSOAL.Pessoal.Columns.Numtit, _
            DALPESSOAL.Vencimento.Columns.TaxaIRSVencimento, _
            DALPESSOAL.TabelaRubrica.CodigoInternoColumn.QualifiedName, _
            DALPESSOAL.Pessoal.NfildefColumn.QualifiedName, _
            DALPESSOAL.Vencimento.Columns.SitFiscal_EstadoCivil, _
            DALPESSOAL.Vencimento.Columns.SitFiscal_Titulares, _
            DALPESSOAL.Vencimento.Columns.SitFiscal_Dependentes, _
            DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName
            ).
            From(DALPESSOAL.Vencimento.Schema).
            InnerJoin(DALPESSOAL.VencimentosAbono.Fk_VencimentoColumn, DALPESSOAL.Vencimento.Pk_VencimentoColumn).
            InnerJoin(DALPESSOAL.TabelaRubrica.Pk_TabelaRubricaColumn, DALPESSOAL.VencimentosAbono.Fk_AbonoColumn).
            InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).
            LeftOuterJoin(DALPESSOAL.CategoriaProfissional.Pk_CategoriaProfissionalColumn, DALPESSOAL.Pessoal.Id_CategoriaColumn).
            LeftOuterJoin(DALPESSOAL.EstadosCivi.Pk_EstadoCivilColumn, DALPESSOAL.Pessoal.Id_EstadoCivilColumn).
            BuildSqlStatement()

            ' Filters are appended as raw text after BuildSqlStatement, and the values travel as @
            ' parameters given to SQL.Q. Valor <> 0 drops abonos worth zero.
            QueryString = QueryString & " WHERE (" & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND (" & DALPESSOAL.VencimentosAbono.Columns.Valor & " <> 0) "

            'Adiciona condição SFN ao WHERE
            QueryString = QueryString & "AND (" & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) AND (" & DALPESSOAL.TabelaRubrica.TipoAbonoColumn.QualifiedName & " IN (3, 33) ) "

            ' FF = 0 means no funding-source restriction. The @FF parameter is still passed to
            ' SQL.Q in every case; the SQL text just does not reference it.
            If FF <> 0 Then
                QueryString = QueryString & "AND (" & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = @FF) "
            End If

            ' Sorted by Vencimento name, then by abono type.
            QueryString = QueryString & "ORDER BY " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome & ", " & DALPESSOAL.TabelaRubrica.Columns.TipoAbono & " "
            Dim ds As New DataSet

            ' ds receives only the type 3 and 33 abonos. It is not read in this method; it is
            ' handed to GenerateReciboVencimento_SFN for each Vencimento of the main pass.
            ds.Tables.Add(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QueryString, SQL.Parameter("IDEscola", IDEscola),
                                New SqlParameter() {SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", FF), SQL.Parameter("PKPessoal", PKPessoal)}))


            'Query para ir buscar os abonos n
            QueryString = DALPESSOAL.DB.Select( _
                DALPESSOAL.Vencimento.Columns.Pk_Vencimento, _
                DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome, _
                DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Indice, _
                DALPESSOAL.Vencimento.Columns.VencimentoBase, _
                DALPESSOAL.Vencimento.Columns.TotalReceber, _
                DALPESSOAL.Vencimento.Columns.Observacoes, _
                DALPESSOAL.Pessoal.Columns.Cf, _
                DALPESSOAL.TabelaRubrica.Columns.Designacao, _
                DALPESSOAL.VencimentosAbono.Columns.Valor, _
                DALPESSOAL.Vencimento.Columns.HorarioSemanal, _
                DALPESSOAL.Vencimento.Columns.VencimentoHorario, _
                DALPESSOAL.Pessoal.Columns.Numproc, _
                DALPESSOAL.Pessoal.Columns.Nib, _
                " CASE WHEN (ISNULL(" & DALPESSOAL.Vencimento.CategoriaProfissionalVencColumn.QualifiedName & ",'') = '') THEN " & DALPESSOAL.CategoriaProfissional.CategoriaColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI ELSE " & DALPESSOAL.Vencimento.CategoriaProfissionalVencColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI END AS Categoria", _
                DALPESSOAL.EstadosCivi.Columns.Pk_EstadoCivil, _
                DALPESSOAL.Pessoal.Columns.Numfil, _
                DALPESSOAL.Pessoal.Columns.Numtit, _
                DALPESSOAL.Vencimento.Columns.TaxaIRSVencimento, _
                DALPESSOAL.TabelaRubrica.CodigoInternoColumn.QualifiedName, _
                DALPESSOAL.Pessoal.NfildefColumn.QualifiedName, _
                DALPESSOAL.Vencimento.Columns.SitFiscal_EstadoCivil, _
                DALPESSOAL.Vencimento.Columns.SitFiscal_Titulares, _
                DALPESSOAL.Vencimento.Columns.SitFiscal_Dependentes, _
                DALPESSOAL.Pessoal.IbanColumn.QualifiedName, _
                DALPESSOAL.Pessoal.Swift_BicColumn.QualifiedName, _
                DALPESSOAL.Pessoal.Iban_MultiMoedaColumn.QualifiedName, _
                DALPESSOAL.Pessoal.Swift_Bic_MultiMoedaColumn.QualifiedName, _
                DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName, _
                DALPESSOAL.TabelaRubrica.TipoAbonoColumn.QualifiedName, _
                DALPESSOAL.TabelaRubrica.RetroactivoColumn.QualifiedName
                ).
                From(DALPESSOAL.Vencimento.Schema).
                InnerJoin(DALPESSOAL.VencimentosAbono.Fk_VencimentoColumn, DALPESSOAL.Vencimento.Pk_VencimentoColumn).
                InnerJoin(DALPESSOAL.TabelaRubrica.Pk_TabelaRubricaColumn, DALPESSOAL.VencimentosAbono.Fk_AbonoColumn).
                InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).
                LeftOuterJoin(DALPESSOAL.CategoriaProfissional.Pk_CategoriaProfissionalColumn, DALPESSOAL.Pessoal.Id_CategoriaColumn).
                LeftOuterJoin(DALPESSOAL.EstadosCivi.Pk_EstadoCivilColumn, DALPESSOAL.Pessoal.Id_EstadoCivilColumn).
                BuildSqlStatement()

            ' Same filters as the first query, but with NOT IN (3, 33), so types 3 and 33 go to ds
            ' and other types come here. Because Valor <> 0 applies here too, a Vencimento whose
            ' remaining abonos are all zero is missing from ds2. The ds4 query picks it up later
            ' instead.
            QueryString = QueryString & " WHERE (" & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND (" & DALPESSOAL.VencimentosAbono.Columns.Valor & " <> 0) "

            'Adiciona condição SFN ao WHERE
            QueryString = QueryString & "AND (" & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) AND (" & DALPESSOAL.TabelaRubrica.TipoAbonoColumn.QualifiedName & " NOT IN (3, 33) ) "

            If FF <> 0 Then
                QueryString = QueryString & "AND (" & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = @FF) "
            End If

            QueryString = QueryString & "ORDER BY " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome & ", " & DALPESSOAL.TabelaRubrica.Columns.TipoAbono & " "
            Dim ds2 As New DataSet

            ' ds2 is the backbone of the main pass: its distinct Pk_Vencimento values become
            ' listVencimentos, and its rows become the abono side of each receipt line. The extra
            ' Iban, Swift_Bic, TipoAbono and Retroactivo columns selected above are read only from
            ' these rows.
            ds2.Tables.Add(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QueryString, SQL.Parameter("IDEscola", IDEscola),
                                 New SqlParameter() {SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", FF), SQL.Parameter("PKPessoal", PKPessoal)}))


            'Query para ir buscar os descontos
            QueryString = DALPESSOAL.DB.Select( _
                DALPESSOAL.Vencimento.Columns.Pk_Vencimento, _
                DALPESSOAL.Vencimento.NomeColumn.QualifiedName, _
                DALPESSOAL.Vencimento.IndiceColumn.QualifiedName, _
                DALPESSOAL.Vencimento.Columns.VencimentoBase, _
                DALPESSOAL.Vencimento.Columns.TotalReceber, _
                DALPESSOAL.Vencimento.Columns.Observacoes, _
                DALPESSOAL.Pessoal.Columns.Cf, _
                DALPESSOAL.Desconto.Columns.TipoDesconto, _
                DALPESSOAL.Desconto.Columns.DescontoX, _
                DALPESSOAL.VencimentosDesconto.Columns.Valor, _
                DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto, _
                DALPESSOAL.VencimentosDesconto.Columns.Pk_VencimentoDesconto, _
                DALPESSOAL.VencimentosDesconto.Columns.ObsVencDesconto, _
                DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName, _
                DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " AS PK_Pessoal ", _
                DALPESSOAL.Desconto.OrdemColumn.QualifiedName
            ).
            From(DALPESSOAL.Vencimento.Schema).
            InnerJoin(DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn, DALPESSOAL.Vencimento.Pk_VencimentoColumn).
            InnerJoin(DALPESSOAL.Desconto.Pk_DescontoColumn, DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn).
            InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).
            BuildSqlStatement()

            ' No discount-type restriction here: every nonzero discount on the person's Vencimento
            ' rows is loaded. The type switch in the main loop decides which ones are recalculated
            ' and how.
            QueryString = QueryString & " WHERE (" & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND (" & DALPESSOAL.VencimentosDesconto.Columns.Valor & " <> 0) "

            'Adiciona condição SFN ao WHERE
            QueryString = QueryString & "AND (" & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) "

            If FF <> 0 Then
                QueryString = QueryString & "AND (" & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = @FF) "
            End If

            ' Sorted by name and Ordem. The per-Vencimento Select re-sorts by Ordem anyway, so the
            ' receipt's discount order does not depend on this clause.
            QueryString = QueryString & "ORDER BY " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome & ", " & DALPESSOAL.Desconto.Columns.Ordem & " "

            Dim ds3 As New DataSet

            ' ds3 supplies the per-Vencimento discount rows that the type switch classifies by
            ' TipoDesconto and Fk_Desconto.
            ds3.Tables.Add(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QueryString, SQL.Parameter("IDEscola", IDEscola),
                                 New SqlParameter() {SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", FF), SQL.Parameter("PKPessoal", PKPessoal)}))


            ' Hand-written query for retroactive IRS. It returns one row per
            ' VencimentosBaseRetroactivos entry with a nonzero IRSDiferenca for this school, year
            ' and month, joined through VencimentosBase to Vencimentos. Each row is shaped like a
            ' discount row, with the literal name 'IRS_Retro', the difference as Valor, and the
            ' retroactive month and applied rate.
            Dim QueryStringIRSRetro = "SELECT " & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ", " & DALPESSOAL.Vencimento.NomeColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.IndiceColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.VencimentoBaseColumn.QualifiedName & ", "
            QueryStringIRSRetro = QueryStringIRSRetro & DALPESSOAL.Vencimento.TotalReceberColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.ObservacoesColumn.QualifiedName & ", " & "'IRS_Retro' AS Desconto, IRSDiferenca AS Valor, " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & ", "
            QueryStringIRSRetro = QueryStringIRSRetro & "'' AS ObsVencDesconto, " & DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName & ", VencimentosBaseRetroactivos.Mes, TaxaAplicadaIRSRetroativos "
            QueryStringIRSRetro = QueryStringIRSRetro & "FROM VencimentosBaseRetroactivos inner join "
            QueryStringIRSRetro = QueryStringIRSRetro & "VencimentosBase on PK_VencimentoBase = FK_VencimentoBase inner join "
            QueryStringIRSRetro = QueryStringIRSRetro & "Vencimentos on pk_vencimento = fk_vencimento "
            QueryStringIRSRetro = QueryStringIRSRetro & " WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (IRSDiferenca <> 0) "

            ' Unlike the other queries, the person filter is added only when PKPessoal is nonzero,
            ' so 0 here takes every person of the school for that month.
            If PKPessoal <> 0 Then
                QueryStringIRSRetro = QueryStringIRSRetro & "AND (" & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) "
            End If

            If FF <> 0 Then
                QueryStringIRSRetro = QueryStringIRSRetro & "AND (" & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = @FF) "
            End If

            Dim tabelaDescontosIRSRetro As DataTable
            ' Runs against BdItem.Pessoal rather than the SubSonic provider used by the other
            ' queries. The parameter array always carries PKPessoal and FF, even when the text
            ' does not reference them.
            tabelaDescontosIRSRetro = SQL.Q(BdItem.Pessoal, QueryStringIRSRetro, SQL.Parameter("IDEscola", IDEscola),
            New SqlParameter() {SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", FF), SQL.Parameter("PKPessoal", PKPessoal)})



            ' Only in the post-November-2024 period are the retroactive rows passed on, together
            ' with ds3's discount table itself rather than a copy.
            If TemIRSAjustadoAposNovembro2024 Then
                Dim impressoesNew As New ImpressoesServiceNew2

                ' The two trailing Boolean arguments are fixed here.
                impressoesNew.CheckReciboVencimentoDescontosIRS(Ano, ds3.Tables(0), tabelaDescontosIRSRetro, True, False)

            End If

            ' The copy is taken after the IRS check, so it reflects whatever that call left in
            ' ds3's table. Every UpdateDescontos_ReciboVencimento call receives this copy, while
            ' the rows being classified still come from ds3. Because DataTable.Copy duplicates the
            ' rows, a change to one table is not seen in the other.
            Dim ListadeDescontosWithIRSRetro As DataTable = (ds3.Tables(0).Copy())


            Dim QueryTaxaEfetivaMensal As String
            ' Yields one row per NIF (CF): MAX collapses several Vencimento rows and IR discount
            ' rows into single Taxa, TaxaIRSDescontos and TaxaEfetivaMensal values. The left join
            ' keeps people with no VencimentosDescontosIR rows; their TaxaIRSDescontos is NULL and
            ' is read as 0 later.
            QueryTaxaEfetivaMensal = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Cf,
                                                          "MAX(" & DALPESSOAL.Vencimento.Columns.TaxaIRSVencimento & ") AS Taxa, " & "MAX(" & DALPESSOAL.VencimentosDescontosIR.TaxaAplicadaCorrenteAnoColumn.QualifiedName & ") AS TaxaIRSDescontos ",
                                                          "MAX(" & DALPESSOAL.Vencimento.Columns.TaxaEfetivaMensalIRS & ") AS TaxaEfetivaMensal "
                    ).
                    From(DALPESSOAL.Vencimento.Schema).
                    InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).
                    LeftOuterJoin(DALPESSOAL.VencimentosDescontosIR.Fk_VencimentoColumn, DALPESSOAL.Vencimento.Pk_VencimentoColumn).
                    BuildSqlStatement()

            QueryTaxaEfetivaMensal = QueryTaxaEfetivaMensal & " WHERE (" & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) "

            ' Restricted to the same person, with the same optional FF filter as the other
            ' queries.
            QueryTaxaEfetivaMensal = QueryTaxaEfetivaMensal & "AND (" & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) "

            If FF <> 0 Then
                QueryTaxaEfetivaMensal = QueryTaxaEfetivaMensal & "AND (" & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = @FF) "

            End If

            ' Grouping by CF is what lets both receipt passes look up the rates with a single
            ' Select on CF.
            QueryTaxaEfetivaMensal = QueryTaxaEfetivaMensal & "GROUP BY " & DALPESSOAL.Pessoal.Columns.Cf & " "
            Dim dsTaxaEfetivaMensal As New DataSet

            dsTaxaEfetivaMensal.Tables.Add(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QueryTaxaEfetivaMensal, SQL.Parameter("IDEscola", IDEscola),
                                                 New SqlParameter() {SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", FF), SQL.Parameter("PKPessoal", PKPessoal)}))


            'Query para desconto / ferias - CGA
            Dim QueryDescontoFeriasCGA = "SELECT SUM(" & DALPESSOAL.VencimentosDescontosCGA.DescontoColumn.QualifiedName & ") AS TotalFerias, "
            ' A template, not yet a query: {0} appears twice and is not filled here. The template
            ' is passed with IDVencimento to GetValoresDesconto_ReciboVencimento. The outer SUM
            ' over CGA codes '30' and '31' becomes TotalFerias. The scalar subquery over codes
            ' '32' and '33' becomes TotalNatal for the same Vencimento.
            QueryDescontoFeriasCGA = QueryDescontoFeriasCGA & "(SELECT SUM(" & DALPESSOAL.VencimentosDescontosCGA.DescontoColumn.QualifiedName & ") AS Total "
            QueryDescontoFeriasCGA = QueryDescontoFeriasCGA & "FROM " & DALPESSOAL.Tables.VencimentosDescontosCGA & " INNER JOIN " & DALPESSOAL.Tables.CodigosSituacaoCGA & " ON " & DALPESSOAL.VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn.QualifiedName & " = " & DALPESSOAL.CodigosSituacaoCGA.Pk_CodigoSituacaoCGAColumn.QualifiedName & " "
            QueryDescontoFeriasCGA = QueryDescontoFeriasCGA & "WHERE (" & DALPESSOAL.CodigosSituacaoCGA.CodigoColumn.QualifiedName & " IN ('32', '33')) AND (" & DALPESSOAL.VencimentosDescontosCGA.Fk_VencimentoColumn.QualifiedName & " = {0})) AS TotalNatal "
            QueryDescontoFeriasCGA = QueryDescontoFeriasCGA & "FROM " & DALPESSOAL.Tables.VencimentosDescontosCGA & " INNER JOIN " & DALPESSOAL.Tables.CodigosSituacaoCGA & " ON " & DALPESSOAL.VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn.QualifiedName & " = " & DALPESSOAL.CodigosSituacaoCGA.Pk_CodigoSituacaoCGAColumn.QualifiedName & " "
            QueryDescontoFeriasCGA = QueryDescontoFeriasCGA & "WHERE (" & DALPESSOAL.CodigosSituacaoCGA.CodigoColumn.QualifiedName & " IN ('30', '31')) AND (" & DALPESSOAL.VencimentosDescontosCGA.Fk_VencimentoColumn.QualifiedName & " = {0})"


            'Query para desconto / ferias - IRS
            Dim QueryDescontoFeriasIR = "SELECT " & DALPESSOAL.VencimentosDescontosIR.DescontoSubFeriasColumn.QualifiedName & " AS TotalFerias, " & DALPESSOAL.VencimentosDescontosIR.DescontoSubNatalColumn.QualifiedName & " AS TotalNatal "
            ' Same TotalFerias/TotalNatal shape, read from VencimentosDescontosIR and used for
            ' discount type 5. GROUP BY on both columns returns one row per distinct pair rather
            ' than a sum, so IR rows with differing values yield several result rows.
            QueryDescontoFeriasIR = QueryDescontoFeriasIR & "FROM " & DALPESSOAL.Tables.VencimentosDescontosIR & " "
            QueryDescontoFeriasIR = QueryDescontoFeriasIR & "WHERE (" & DALPESSOAL.VencimentosDescontosIR.Fk_VencimentoColumn.QualifiedName & " = {0}) "
            QueryDescontoFeriasIR = QueryDescontoFeriasIR & "GROUP BY " & DALPESSOAL.VencimentosDescontosIR.DescontoSubFeriasColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosIR.DescontoSubNatalColumn.QualifiedName & " "


            ' Supplementary-IRS variant of the same template, reading ValorDescontoFerias and
            ' ValorDescontoNatal with the same grouping. It is used for discount type 555.
            Dim QueryDescontoFeriasSUPLEMENTARES As String = "SELECT " & DALPESSOAL.VencimentosDescontosIRSSupl.ValorDescontoFeriasColumn.QualifiedName & " AS TotalFerias, " & DALPESSOAL.VencimentosDescontosIRSSupl.ValorDescontoNatalColumn.QualifiedName & " AS TotalNatal "
            QueryDescontoFeriasSUPLEMENTARES = QueryDescontoFeriasSUPLEMENTARES & "FROM " & DALPESSOAL.Tables.VencimentosDescontosIRSSupl & " "
            QueryDescontoFeriasSUPLEMENTARES = QueryDescontoFeriasSUPLEMENTARES & "where (" & DALPESSOAL.VencimentosDescontosIRSSupl.Fk_VencimentoColumn.QualifiedName & " = {0}) "
            QueryDescontoFeriasSUPLEMENTARES = QueryDescontoFeriasSUPLEMENTARES & "GROUP BY " & DALPESSOAL.VencimentosDescontosIRSSupl.ValorDescontoFeriasColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDescontosIRSSupl.ValorDescontoNatalColumn.QualifiedName & " "

            'Query para desconto / ferias - Segurança Social
            Dim QueryDescontoFeriasSegSoc = "SELECT SUM(" & DALPESSOAL.VencimentosDescontosSegSocial.ValorDescontoColumn.QualifiedName & ") AS TotalFerias, "
            ' Social Security template for discount type 12. The outer SUM over TipoRemuneracao
            ' 'F' is TotalFerias, and the subquery over 'N' is TotalNatal, with the outer alias
            ' replacing the inner one.
            QueryDescontoFeriasSegSoc = QueryDescontoFeriasSegSoc & "(SELECT SUM(" & DALPESSOAL.VencimentosDescontosSegSocial.ValorDescontoColumn.QualifiedName & ") AS TotalNatal "
            QueryDescontoFeriasSegSoc = QueryDescontoFeriasSegSoc & "FROM " & DALPESSOAL.Tables.VencimentosDescontosSegSocial & " "
            QueryDescontoFeriasSegSoc = QueryDescontoFeriasSegSoc & "WHERE (" & DALPESSOAL.VencimentosDescontosSegSocial.TipoRemuneracaoColumn.QualifiedName & " = 'N') AND (" & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " = {0})) AS TotalNatal "
            QueryDescontoFeriasSegSoc = QueryDescontoFeriasSegSoc & "FROM " & DALPESSOAL.Tables.VencimentosDescontosSegSocial & " "
            QueryDescontoFeriasSegSoc = QueryDescontoFeriasSegSoc & "WHERE (" & DALPESSOAL.VencimentosDescontosSegSocial.TipoRemuneracaoColumn.QualifiedName & " = 'F') AND (" & DALPESSOAL.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " = {0}) "

            'Vai buscar a lista de vencimentos
            Dim listVencimentos As New List(Of Integer)
            ' Only Vencimento rows with at least one nonzero abono outside types 3 and 33 get a
            ' full receipt in this pass. The same list later excludes them from the ds4 query.
            listVencimentos = ds2.Tables(0).Distinct("Pk_Vencimento").ToList()

            ' With no such Vencimento, -1 keeps the list non-empty. The loop runs once, its
            ' Selects on PK_Vencimento = -1 find nothing, and Continue For ends the pass. BuildIN
            ' in the ds4 query still gets a value to exclude.
            If listVencimentos.Count = 0 Then
                listVencimentos.Add(-1)
            End If

            ' Each pass builds one receipt in dtRelatorio and stores a copy in ListTabelas. It
            ' then calls GenerateReciboVencimento_SFN for the type 3/33 part of the same
            ' Vencimento.
            For LoopT = 0 To listVencimentos.Count - 1

                Dim IDVencimento As Integer = listVencimentos(LoopT)

                ' SUM_VencimentoHorario sums the abono values shown, and SUM_TotalATransferir sums
                ' the discount values shown; their difference is the receipt total.
                Dim SUM_VencimentoHorario As Double = 0
                Dim SUM_TotalATransferir As Double = 0
                ' ii counts the abono lines already written and doubles as the index of the
                ' discount paired with the next line.
                Dim ii As Integer = 0

                ' drRecebimentosRemove holds the discount rows printed on this receipt, in the
                ' order they are added. In this method, drDescontosRemove is filled only through
                ' UpdateDescontos_ReciboVencimento and is then passed to
                ' GenerateReciboVencimento_SFN.
                Dim drRecebimentosRemove As New List(Of DataRow)
                Dim drDescontosRemove As New List(Of DataRow)

                'Limpa a tabela com as rubricas deste vencimento
                dtRelatorio.Rows.Clear()

                'Percorre as linhas na tabela de descontos para preencher as variáveis
                Dim drResultsDescontos As DataRow() = ds3.Tables(0).Select("PK_Vencimento = " & IDVencimento & "", "Ordem Asc")

                ' Sorting by Ordem fixes the order in which discount rows are classified, and so
                ' which abono line each directly added discount is paired with.
                For Loop1 = 0 To drResultsDescontos.Length - 1

                    Dim drr As DataRow = drResultsDescontos(Loop1)

                    'Row
                    Select Case drr.[Try]("TipoDesconto", 0)

                        ' Types 3 and 33 take the rubric path: no query template, with the person,
                        ' Fk_Desconto, year and month passed instead. The result goes through the
                        ' same UpdateDescontos_ReciboVencimento as the other recalculated types.
                        Case 3, 33
                            Dim ValorComercializacao_ReciboVencimento = GetValoresDesconto_ReciboVencimento(IDVencimento, "", PKPessoal, True, drr.[Try]("Fk_Desconto", 0), Ano, Mes)

                            UpdateDescontos_ReciboVencimento(ValorComercializacao_ReciboVencimento, ListadeDescontosWithIRSRetro, drr, drRecebimentosRemove, drDescontosRemove)

                        ' Types 4, 5, 12 and 555 each pass their TotalFerias/TotalNatal template
                        ' with the current IDVencimento. Person, rubric, year and month are passed
                        ' as zero for them.
                        Case 4
                            'FÉRIAS - CGA
                            Dim ValorQuery_ReciboVencimento = GetValoresDesconto_ReciboVencimento(IDVencimento, QueryDescontoFeriasCGA, 0, False, 0, 0, 0)

                            UpdateDescontos_ReciboVencimento(ValorQuery_ReciboVencimento, ListadeDescontosWithIRSRetro, drr, drRecebimentosRemove, drDescontosRemove)

                        Case 5
                            ' A type 5 row whose Fk_Desconto is -9999 is printed as stored and
                            ' skips the IR template; any other type 5 row is recalculated.
                            If drr.[Try]("FK_Desconto", 0) = -9999 Then
                                drRecebimentosRemove.Add(drr)
                            Else
                                'FÉRIAS - IRS
                                Dim ValorQuery_ReciboVencimento = GetValoresDesconto_ReciboVencimento(IDVencimento, QueryDescontoFeriasIR, 0, False, 0, 0, 0)

                                UpdateDescontos_ReciboVencimento(ValorQuery_ReciboVencimento, ListadeDescontosWithIRSRetro, drr, drRecebimentosRemove, drDescontosRemove)
                            End If

                        Case 12
                            'FÉRIAS - Segurança Social
                            Dim ValorQuery_ReciboVencimento = GetValoresDesconto_ReciboVencimento(IDVencimento, QueryDescontoFeriasSegSoc, 0, False, 0, 0, 0)

                            UpdateDescontos_ReciboVencimento(ValorQuery_ReciboVencimento, ListadeDescontosWithIRSRetro, drr, drRecebimentosRemove, drDescontosRemove)

                        ' Type 555 uses the supplementary-IRS template rather than the
                        ' VencimentosDescontosIR one.
                        Case 555
                            'FÉRIAS - IRS
                            Dim ValorQuery_ReciboVencimento = GetValoresDesconto_ReciboVencimento(IDVencimento, QueryDescontoFeriasSUPLEMENTARES, 0, False, 0, 0, 0)

                            UpdateDescontos_ReciboVencimento(ValorQuery_ReciboVencimento, ListadeDescontosWithIRSRetro, drr, drRecebimentosRemove, drDescontosRemove)

                        Case Else
                            ' Every other type, including a missing TipoDesconto read as 0, is
                            ' printed as stored. The ds3 row itself is added, not a copy.
                            drRecebimentosRemove.Add(drr)

                    End Select

                Next

                'Variáveis para detalhe
                Dim ds_Nome As String = ""
                ' Declared outside the abono loop, so after it they still hold the last abono
                ' row's values. The discount-only lines, the padding rows and
                ' GenerateReciboVencimento_SFN all reuse those values.
                Dim ds_Cf As String = ""
                Dim ds_Indice As String = ""
                Dim ds_VencimentoBase As Double = 0
                Dim ds_Observacoes As String = ""
                Dim ds_NumProc As Integer = 0
                Dim ds_HorarioSemanal As Double = 0
                Dim ds_VencimentoHorario As Double = 0
                Dim ds_Categoria As String = ""
                Dim ds_NIB As String = ""
                Dim ds_SituacaoFiscal As String = ""
                ' ds_Retencao is the rate shown on every line and in the IRS label.
                ' ds_Retencao_Desc is the monthly effective rate, used only in the older 'Limite'
                ' label. Both are assigned only when the looked-up rate is nonzero.
                Dim ds_Retencao As String = ""
                Dim ds_Retencao_Desc As String = ""
                ' Overwritten on every abono row, so the last row's funding source labels the
                ' whole receipt.
                Dim descFF As String = ""

                ' Each abono row of this Vencimento becomes one receipt line; no sort expression
                ' is passed to Select.
                Dim dr_Results As DataRow() = ds2.Tables(0).Select("PK_Vencimento = " & IDVencimento & "")

                For Loop1 = 0 To dr_Results.Length - 1

                    Dim dr As DataRow = dr_Results(Loop1)

                    Dim Recebimento_Nome As String = ""
                    Dim Recebimento_Valor As Double = 0

                    Dim Desconto_Nome As String = ""
                    Dim Desconto_Valor As Double = 0

                    'Dados do detalhe
                    ds_Nome = UtilService.TryGetValue(Of String)(dr("Nome"), "")
                    ds_Cf = UtilService.TryGetValue(Of String)(dr("CF"), "")
                    ds_Indice = UtilService.TryGetValue(Of String)(dr("Indice"), "")
                    ds_VencimentoBase = UtilService.TryGetValue(Of Double)(dr("VencimentoBase"), 0)

                    'Recebimento
                    Recebimento_Nome = UtilService.TryGetValue(Of String)(dr("Designacao"), "")
                    ' Only in the post-November-2024 period, non-retroactive abonos of type
                    ' TiposAbono.IRS get text from ImpressoesServiceNew2 appended to their
                    ' designation. listVencimentos(LoopT) is the same value as IDVencimento.
                    If TemIRSAjustadoAposNovembro2024 Then
                        If dr.[Try]("TipoAbono", 0) = TiposAbono.IRS AndAlso Not dr.[Try](Of Boolean)("Retroactivo", False) Then
                            Dim impressoesNew As New ImpressoesServiceNew2
                            Recebimento_Nome &= impressoesNew.CheckReciboVencimentoRetroativosAltPosRemun(listVencimentos(LoopT), Ano, Mes)
                        End If
                    End If
                    Recebimento_Valor = UtilService.TryGetValue(Of Double)(dr("Valor"), 0)

                    'Observações
                    ds_Observacoes = UtilService.TryGetValue(Of String)(dr("Observacoes"), "")

                    'Número de processo
                    ds_NumProc = UtilService.TryGetValue(Of Int32)(dr("NumProc"), 0)

                    'Horário
                    ds_HorarioSemanal = UtilService.TryGetValue(Of Double)(dr("HorarioSemanal"), 0)
                    ds_VencimentoHorario = UtilService.TryGetValue(Of Double)(dr("VencimentoHorario"), 0)

                    'NIB
                    ds_NIB = UtilService.TryGetValue(Of String)(dr("Nib"), "")

                    'Fonte de financiamento (caso exista)
                    descFF = "FF" & dr.[Try](Of String)("FonteFinanciamento", "0")

                    'Escolas multi moeda, têm um caso especial para apresentação dos IBANs
                    If EscolaMultiMoeda Then

                        ' For multi-currency schools the NIB is discarded and rebuilt from up to
                        ' two IBAN/SWIFT pairs, one per line. For example, an empty Iban with a
                        ' filled Iban_MultiMoeda gives only the multi-currency pair, with no
                        ' leading line break, because the newline is added only after a first
                        ' pair.
                        ds_NIB = ""

                        Dim Iban As String = dr.[Try](Of String)("Iban", "")
                        Dim Swift_Bic As String = dr.[Try](Of String)("Swift_Bic", "")
                        Dim Iban_MultiMoeda As String = dr.[Try](Of String)("Iban_MultiMoeda", "")
                        Dim Swift_Bic_MultiMoeda As String = dr.[Try](Of String)("Swift_Bic_MultiMoeda", "")

                        If Trim(Iban) <> "" Then
                            ds_NIB = Iban & " " & Swift_Bic
                        End If
                        If Trim(Iban_MultiMoeda) <> "" Then
                            If Trim(ds_NIB) <> "" Then
                                ds_NIB = ds_NIB & vbNewLine
                            End If
                            ds_NIB = ds_NIB & Iban_MultiMoeda & " " & Swift_Bic_MultiMoeda
                        End If

                    End If

                    'Categoria
                    ds_Categoria = UtilService.TryGetValue(Of String)(dr("Categoria"), "")

                    'Codigo interno
                    Dim ds_CodigoInterno As String = UtilService.TryGetValue(Of String)(dr("CodigoInterno"), "")

                    ' Retirar Retenção de IRS - Solução temporária
                    Dim RemoveTitulo_IRS As Boolean = False

                    'Situações fiscais
                    Dim SitFiscalEstadoCivil As String = dr.[Try](Of String)("SitFiscal_EstadoCivil", "")
                    Dim SitFiscalTitulares As Integer = dr.[Try]("SitFiscal_Titulares", 0)
                    Dim SitFiscalDependentes As Integer = dr.[Try]("SitFiscal_Dependentes", 0)

                    ' Manual fiscal data on the Vencimento wins when SitFiscal_EstadoCivil is
                    ' non-blank, and titulares and dependents then come from the same Vencimento.
                    ' For example, 'X', 1 and 2 give 'X / 1 Titular(es) / 2 Dependente(s)', and 0
                    ' dependents gives ' / Sem Dependentes'.
                    If Trim(SitFiscalEstadoCivil) <> "" Then
                        ds_SituacaoFiscal = SitFiscalEstadoCivil & " / " & SitFiscalTitulares & " Titular(es)"
                        Select Case SitFiscalDependentes
                            Case 0
                                ds_SituacaoFiscal = ds_SituacaoFiscal & " / Sem Dependentes"
                            Case Else
                                ds_SituacaoFiscal = ds_SituacaoFiscal & " / " & SitFiscalDependentes & " Dependente(s)"
                        End Select
                    Else
                        ' Otherwise the text is derived from the person record: marital-status
                        ' keys 1 and 5 print 'Casado(a)', and any other key, or a null read as 0,
                        ' prints 'Não Casado(a)'.
                        Dim auxSituacaoFiscalReport As String = ""

                        Select Case UtilService.TryGetValue(Of Integer)(dr("Pk_EstadoCivil"), 0)
                            Case 1, 5
                                auxSituacaoFiscalReport = "Casado(a)"
                            Case Else
                                auxSituacaoFiscalReport = "Não Casado(a)"
                        End Select
                        ds_SituacaoFiscal = auxSituacaoFiscalReport & " / " & UtilService.TryGetValue(Of Integer)(dr("Numtit"), 0) & " Titular(es)"


                        ' Dependents are NumFil plus Nfildef, each defaulting to 0. For example, 2
                        ' and 1 print ' / 3 Dependente(s)', and a total of 0 prints ' / Sem
                        ' Dependentes'.
                        Dim nr_Filhos As Integer = dr.[Try](Of Integer)("NumFil", 0) + dr.[Try](Of Integer)("Nfildef", 0)
                        Select Case nr_Filhos
                            Case 0
                                ds_SituacaoFiscal = ds_SituacaoFiscal & " / Sem Dependentes"
                            Case Else
                                ds_SituacaoFiscal = ds_SituacaoFiscal & " / " & nr_Filhos & " Dependente(s)"
                        End Select

                    End If


                    Dim taxaIRSCalculada As Double = 0
                    Dim taxaEfetivaMensal As Double = 0

                    ' A blank CF skips the lookup, since 'CF = ' alone is not a valid filter
                    ' expression. A CF with no row leaves both rates at 0, so neither rate text is
                    ' set.
                    Dim rowTaxaEfetivaMensal As DataRow = If(Trim(ds_Cf) = "", Nothing, dsTaxaEfetivaMensal.Tables(0).Select("CF = " & ds_Cf & "").FirstOrDefault)

                    If rowTaxaEfetivaMensal IsNot Nothing Then
                        Dim taxaIRS = rowTaxaEfetivaMensal.[Try](Of Double)("Taxa", 0)
                        taxaIRSCalculada = taxaIRS

                        Dim taxaIRSDescontos = rowTaxaEfetivaMensal.[Try](Of Double)("TaxaIRSDescontos", 0)
                        ' Select Case True takes the first true case. Before 2021 the Vencimento's
                        ' own rate is kept even if an IR discount rate exists; from 2021 on, a
                        ' positive TaxaIRSDescontos replaces it. For example, Ano 2022 with Taxa
                        ' 0.1 and TaxaIRSDescontos 0.125 gives 0.125, while TaxaIRSDescontos 0
                        ' keeps 0.1.
                        Select Case True
                            Case Ano < 2021

                            Case taxaIRSDescontos > 0
                                taxaIRSCalculada = taxaIRSDescontos
                        End Select

                        taxaEfetivaMensal = rowTaxaEfetivaMensal.[Try](Of Double)("TaxaEfetivaMensal", 0)
                    End If

                    ' Rates are fractions: 0.125 * 100 rounds to 12.5, which is concatenated with
                    ' ' %' in the current culture's number format. A zero rate leaves the text as
                    ' it was.
                    If taxaIRSCalculada <> 0 Then
                        ds_Retencao = System.Math.Round(taxaIRSCalculada * 100, 2) & " %"
                    End If

                    ' The monthly effective rate is formatted the same way and appears only in the
                    ' pre-November-2024 IRS label.
                    If taxaEfetivaMensal <> 0 Then
                        ds_Retencao_Desc = System.Math.Round(taxaEfetivaMensal * 100, 2) & " %"
                    End If

                    'Desconto
                    If drRecebimentosRemove.Count > ii Then
                        ' Line ii pairs the ii-th abono with the ii-th printed discount. When the
                        ' discounts run out first, the remaining abono lines carry an empty
                        ' discount name and 0. DBNull name or value fields are left blank or 0
                        ' instead of being cast.
                        If drRecebimentosRemove(ii)("Desconto") IsNot System.DBNull.Value Then

                            Desconto_Nome = drRecebimentosRemove(ii)("Desconto")
                            ' Multi-currency schools show the discount's observation after its
                            ' name, separated by a space.
                            If EscolaMultiMoeda Then
                                Dim ObsVencDesconto As String = drRecebimentosRemove(ii).[Try](Of String)("ObsVencDesconto", "")
                                If Trim(ObsVencDesconto) <> "" Then
                                    Desconto_Nome = Desconto_Nome & " " & ObsVencDesconto
                                End If
                            End If

                        End If

                        If drRecebimentosRemove(ii)("Valor") IsNot System.DBNull.Value Then
                            Desconto_Valor = drRecebimentosRemove(ii)("Valor")
                        End If

                    End If

                    'Incrementa linha
                    ii = ii + 1

                    'Vai acumulando os totais
                    SUM_VencimentoHorario = SUM_VencimentoHorario + Recebimento_Valor
                    ' Both sums are unrounded doubles; rounding happens once, on the final
                    ' difference.
                    SUM_TotalATransferir = SUM_TotalATransferir + Desconto_Valor

                    ' The rate suffix is added only when the name is exactly 'IRS', so a name
                    ' already extended with an observation gets no suffix. After November 2024 it
                    ' reads like 'IRS (Efet. 12.5 %)'; before that, like 'IRS (Efet. 12.5 % /
                    ' Limite 11 %)'.
                    If TemIRSAposJunho2023 Then
                        If Desconto_Nome = "IRS" Then
                            If TemIRSAjustadoAposNovembro2024 Then
                                Desconto_Nome &= " (Efet. " & ds_Retencao & ")"
                            Else
                                Desconto_Nome &= " (Efet. " & ds_Retencao & " / Limite " & ds_Retencao_Desc & ")"
                            End If
                        End If
                    End If
                    ' Values follow the dtRelatorio column order by position. TotalReceber is 0
                    ' for now, and the last column gets ds_Retencao.
                    dtRelatorio.Rows.Add(ds_Nome, ds_Cf, ds_Indice, ds_VencimentoBase, Recebimento_Nome, Recebimento_Valor, Desconto_Nome, Desconto_Valor, 0, ds_Observacoes, ds_NumProc, ds_HorarioSemanal, ds_VencimentoHorario, ds_Categoria, ds_NIB, ds_SituacaoFiscal, ds_Retencao)


                Next

                'Descontos que nao tenham recebimento
                For Loop2 = ii To drRecebimentosRemove.Count - 1

                    'Le o resto dos descontos que não têm linhas de abonos
                    Dim Desconto_Nome As String = ""
                    ' Discounts beyond the number of abono lines get their own lines with an empty
                    ' abono. They reuse the detail values and rate texts left by the last abono
                    ' row.
                    Dim Desconto_Valor As Double = 0

                    If drRecebimentosRemove(Loop2)("Desconto") IsNot System.DBNull.Value Then
                        Desconto_Nome = drRecebimentosRemove(Loop2)("Desconto")
                        If EscolaMultiMoeda Then
                            Dim ObsVencDesconto As String = drRecebimentosRemove(Loop2).[Try](Of String)("ObsVencDesconto", "")
                            If Trim(ObsVencDesconto) <> "" Then
                                Desconto_Nome = Desconto_Nome & " " & ObsVencDesconto
                            End If
                        End If

                    End If
                    If drRecebimentosRemove(Loop2)("Valor") IsNot System.DBNull.Value Then
                        Desconto_Valor = drRecebimentosRemove(Loop2)("Valor")
                    End If

                    ' Discount-only lines count toward the discount total just like paired ones.
                    SUM_TotalATransferir = SUM_TotalATransferir + Desconto_Valor

                    If TemIRSAposJunho2023 Then
                        If Desconto_Nome = "IRS" Then
                            If TemIRSAjustadoAposNovembro2024 Then
                                Desconto_Nome &= " (Efet. " & ds_Retencao & ")"
                            Else
                                Desconto_Nome &= " (Efet. " & ds_Retencao & " / Limite " & ds_Retencao_Desc & ")"
                            End If
                        End If
                    End If

                    ' On these lines the abono name is empty and its value is 0.
                    dtRelatorio.Rows.Add(ds_Nome, ds_Cf, ds_Indice, ds_VencimentoBase, "", 0, Desconto_Nome, Desconto_Valor, 0, ds_Observacoes, ds_NumProc, ds_HorarioSemanal, ds_VencimentoHorario, ds_Categoria, ds_NIB, ds_SituacaoFiscal, ds_Retencao)

                Next

                'Total a transferir
                Dim TOTAL_TotalATransferir As Double = UtilService.Arredonda(SUM_VencimentoHorario - SUM_TotalATransferir, 2)

                'Se for negativo, deixa a zero, porque nestes casos o valor é um recebimento nos descontos
                If TOTAL_TotalATransferir < 0 Then
                    ' For example, abonos of 1500 and discounts of 1600.004 give -100 after
                    ' rounding to two places, which is shown as 0, so the stored total is never
                    ' negative.
                    TOTAL_TotalATransferir = 0
                End If

                'Coloca o total em todas as linhas
                For Each row As DataRow In dtRelatorio.Rows
                    ' Every line written so far, including discount-only lines, carries the same
                    ' total. The padding rows added next get 0 instead.
                    row("TotalReceber") = TOTAL_TotalATransferir
                Next

                'Termina este vencimento avançando para o próximo
                If dtRelatorio.Rows.Count = 0 Then
                    ' An empty receipt is skipped entirely: no table is stored and
                    ' GenerateReciboVencimento_SFN is not called for this Vencimento. This is also
                    ' how the -1 pass ends.
                    Continue For
                End If

                'Adiciona linhas até 3 linhas vazias
                For i = dtRelatorio.Rows.Count To 3
                    ' The loop runs from the current row count up to 3 inclusive, so every stored
                    ' receipt has at least four rows: one line gets three padding rows, and four
                    ' or more get none. Padding rows repeat the header details but leave abono,
                    ' discount and observation empty.
                    dtRelatorio.Rows.Add(ds_Nome, ds_Cf, ds_Indice, ds_VencimentoBase, "", 0, "", 0, 0, "", ds_NumProc, ds_HorarioSemanal, ds_VencimentoHorario, ds_Categoria, ds_NIB, ds_SituacaoFiscal, ds_Retencao)
                Next

                ' A copy is stored because dtRelatorio is cleared and reused. The two extra
                ' columns exist only on the stored table, not on the scratch schema.
                Dim dtRelatorio2 As New DataTable
                dtRelatorio2 = dtRelatorio.Copy()

                dtRelatorio2.Columns.Add("MesTexto", GetType(String))
                dtRelatorio2.Columns.Add("FF", GetType(String))

                'Preenche MesTexto com o mês que veio no parâmetro
                For Each row As DataRow In dtRelatorio2.Rows

                    ' Every row gets the caller's month text and the last abono row's
                    ' funding-source label, for example 'FF2', or 'FF0' when FonteFinanciamento is
                    ' null.
                    row("MesTexto") = NomeMes
                    row("FF") = descFF

                Next
                ' Marks the filled rows as unchanged, so the stored table has no pending row
                ' states.
                dtRelatorio2.AcceptChanges()


                'Adiciona à lista de DataTable
                ListTabelas.Add(dtRelatorio2)
                ' Cleared before the call, so GenerateReciboVencimento_SFN receives the receipt
                ' schema with no rows.
                dtRelatorio.Rows.Clear()


                ' Receives the type 3/33 abonos (ds), the discount rows gathered in
                ' drDescontosRemove, the empty scratch table, the result list, and the last abono
                ' row's details and rates. It runs after this Vencimento's main receipt is already
                ' in ListTabelas.
                GenerateReciboVencimento_SFN(ds, IDVencimento, drDescontosRemove, dtRelatorio, ListTabelas _
                                         , ds_Nome, ds_Cf, ds_Indice, ds_VencimentoBase, ds_NumProc, ds_HorarioSemanal, ds_VencimentoHorario, ds_Categoria, ds_NIB, ds_SituacaoFiscal, ds_Retencao _
                                         , NomeMes, TemIRSAposJunho2023, ds_Retencao_Desc, TemIRSAjustadoAposNovembro2024)

            Next


            'Tem o código de tratamento para o SFN, porque os vencimentos estão preenchidos com registos nos descontos nas outras situações

            'Query que vai buscar os vencimentos sem descontos
            QueryString = DALPESSOAL.DB.Select(
                    DALPESSOAL.Vencimento.Columns.Pk_Vencimento,
                    DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome,
                    DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Indice,
                    DALPESSOAL.Vencimento.Columns.VencimentoBase,
                    DALPESSOAL.Vencimento.Columns.TotalReceber,
                    DALPESSOAL.Vencimento.Columns.Observacoes,
                    DALPESSOAL.Pessoal.Columns.Cf,
                    DALPESSOAL.Vencimento.Columns.HorarioSemanal,
                    DALPESSOAL.Vencimento.Columns.VencimentoHorario,
                    DALPESSOAL.Pessoal.Columns.Numproc,
                    DALPESSOAL.Pessoal.Columns.Nib,
                    " CASE WHEN (ISNULL(" & DALPESSOAL.Vencimento.CategoriaProfissionalVencColumn.QualifiedName & ",'') = '') THEN " & DALPESSOAL.CategoriaProfissional.CategoriaColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI ELSE " & DALPESSOAL.Vencimento.CategoriaProfissionalVencColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI END AS Categoria",
                    DALPESSOAL.EstadosCivi.Columns.Pk_EstadoCivil,
                    DALPESSOAL.Pessoal.Columns.Numfil,
                    DALPESSOAL.Pessoal.Columns.Numtit,
                    DALPESSOAL.Vencimento.Columns.TaxaIRSVencimento,
                    DALPESSOAL.Vencimento.Columns.SitFiscal_EstadoCivil,
                    DALPESSOAL.Vencimento.Columns.SitFiscal_Titulares,
                    DALPESSOAL.Vencimento.Columns.SitFiscal_Dependentes,
                    DALPESSOAL.Pessoal.NfildefColumn.QualifiedName,
                    DALPESSOAL.Pessoal.IbanColumn.QualifiedName,
                    DALPESSOAL.Pessoal.Swift_BicColumn.QualifiedName,
                    DALPESSOAL.Pessoal.Iban_MultiMoedaColumn.QualifiedName,
                    DALPESSOAL.Pessoal.Swift_Bic_MultiMoedaColumn.QualifiedName,
                    DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName).
                From(DALPESSOAL.Vencimento.Schema).
                InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).
                LeftOuterJoin(DALPESSOAL.CategoriaProfissional.Pk_CategoriaProfissionalColumn, DALPESSOAL.Pessoal.Id_CategoriaColumn).
                LeftOuterJoin(DALPESSOAL.EstadosCivi.Pk_EstadoCivilColumn, DALPESSOAL.Pessoal.Id_EstadoCivilColumn).
                BuildSqlStatement()

            ' No abono or discount join here, so the query returns one row per Vencimento.
            QueryString = QueryString & " WHERE (" & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) "

            ' Selects the person's Vencimento rows for this school, year and month that are not in
            ' listVencimentos. These are the ones with no nonzero abono outside types 3 and 33,
            ' which includes Vencimentos whose only abonos are of types 3 or 33.
            QueryString = QueryString & "AND (" & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND (" & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " NOT IN " & GLOBAL_.UtilService.BuildIN(listVencimentos, "") & ") "
            QueryString = QueryString & "AND (" & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) "

            If FF <> 0 Then
                QueryString = QueryString & "AND (" & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = @FF) "
            End If


            QueryString = QueryString & "ORDER BY " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome & " "

            Dim ds4 As New DataSet
            ' Each row of ds4 becomes its own receipt table, in Vencimento name order.
            ds4.Tables.Add(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, QueryString, SQL.Parameter("IDEscola", IDEscola),
                                 New SqlParameter() {SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", FF), SQL.Parameter("PKPessoal", PKPessoal)}))

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ''Percorre ds4 - vencimentos que não tem descontos
            For LoopT = 0 To ds4.Tables(0).Rows.Count - 1

                'Variáveis para detalhe (DS = Dados Separados)
                Dim DS_Nome As String = ""
                ' Declared inside the loop, so nothing carries over between Vencimentos, unlike
                ' the main pass.
                Dim DS_Cf As String = ""
                Dim DS_Indice As String = ""
                Dim DS_VencimentoBase As Double = 0
                Dim DS_Observacoes As String = ""
                ' Unlike the main pass, the total here is the Vencimento's stored TotalReceber
                ' rather than an abono-minus-discount sum, and it is not clamped at zero.
                Dim DS_TotalAReceber As Double = 0
                Dim DS_NumProc As Integer = 0
                Dim DS_HorarioSemanal As Double = 0
                Dim DS_VencimentoHorario As Double = 0
                Dim DS_Categoria As String = ""
                Dim DS_NIB As String = ""

                Dim dr As DataRow = ds4.Tables(0).Rows(LoopT)

                'Dados do detalhe
                DS_Nome = UtilService.TryGetValue(Of String)(dr("Nome"), "")
                DS_Cf = UtilService.TryGetValue(Of String)(dr("CF"), "")
                DS_Indice = UtilService.TryGetValue(Of String)(dr("Indice"), "")
                DS_VencimentoBase = UtilService.TryGetValue(Of Double)(dr("VencimentoBase"), 0)
                DS_Observacoes = UtilService.TryGetValue(Of String)(dr("Observacoes"), "")
                DS_TotalAReceber = UtilService.TryGetValue(Of Double)(dr("TotalReceber"), 0)
                DS_NumProc = UtilService.TryGetValue(Of Int32)(dr("NumProc"), 0)
                DS_HorarioSemanal = UtilService.TryGetValue(Of Double)(dr("HorarioSemanal"), 0)
                DS_VencimentoHorario = UtilService.TryGetValue(Of Double)(dr("VencimentoHorario"), 0)
                DS_NIB = UtilService.TryGetValue(Of String)(dr("Nib"), "")
                DS_Categoria = UtilService.TryGetValue(Of String)(dr("Categoria"), "")

                'Fonte de financiamento (caso exista)
                Dim descFF As String = "FF" & dr.[Try](Of String)("FonteFinanciamento", "0")

                'Escolas multi moeda, têm um caso especial para apresentação dos IBANs
                If EscolaMultiMoeda Then

                    ' Same IBAN/SWIFT rebuild as in the main pass: the NIB is discarded and up to
                    ' two pairs are joined by a line break.
                    DS_NIB = ""

                    Dim Iban As String = dr.[Try](Of String)("Iban", "")
                    Dim Swift_Bic As String = dr.[Try](Of String)("Swift_Bic", "")
                    Dim Iban_MultiMoeda As String = dr.[Try](Of String)("Iban_MultiMoeda", "")
                    Dim Swift_Bic_MultiMoeda As String = dr.[Try](Of String)("Swift_Bic_MultiMoeda", "")

                    If Trim(Iban) <> "" Then
                        DS_NIB = Iban & " " & Swift_Bic
                    End If
                    If Trim(Iban_MultiMoeda) <> "" Then
                        If Trim(DS_NIB) <> "" Then
                            DS_NIB = DS_NIB & vbNewLine
                        End If
                        DS_NIB = DS_NIB & Iban_MultiMoeda & " " & Swift_Bic_MultiMoeda
                    End If

                End If

                'Situações fiscais com informação manual
                Dim DS_SitFiscalEstadoCivil As String = dr.[Try](Of String)("SitFiscal_EstadoCivil", "")
                Dim DS_SitFiscalTitulares As Integer = dr.[Try]("SitFiscal_Titulares", 0)
                Dim DS_SitFiscalDependentes As Integer = dr.[Try]("SitFiscal_Dependentes", 0)

                'Situação Fiscal total
                Dim DS_SituacaoFiscal_Total As String = ""

                ' Same fiscal-situation rules as in the main pass: manual Vencimento data first,
                ' otherwise marital-status keys 1 and 5 and NumFil plus Nfildef.
                If Trim(DS_SitFiscalEstadoCivil) <> "" Then
                    DS_SituacaoFiscal_Total = DS_SitFiscalEstadoCivil & " / " & DS_SitFiscalTitulares & " Titular(es)"
                    Select Case DS_SitFiscalDependentes
                        Case 0
                            DS_SituacaoFiscal_Total = DS_SituacaoFiscal_Total & " / Sem Dependentes"
                        Case Else
                            DS_SituacaoFiscal_Total = DS_SituacaoFiscal_Total & " / " & DS_SitFiscalDependentes & " Dependente(s)"
                    End Select
                Else
                    Dim auxSituacaoFiscalReport As String = ""

                    Select Case UtilService.TryGetValue(Of Integer)(dr("Pk_EstadoCivil"), 0)
                        Case 1, 5
                            auxSituacaoFiscalReport = "Casado(a)"
                        Case Else
                            auxSituacaoFiscalReport = "Não Casado(a)"
                    End Select
                    DS_SituacaoFiscal_Total = auxSituacaoFiscalReport & " / " & UtilService.TryGetValue(Of Integer)(dr("Numtit"), 0) & " Titular(es)"
                    Dim nr_Filhos As Integer = dr.[Try](Of Integer)("NumFil", 0) + dr.[Try](Of Integer)("Nfildef", 0)
                    Select Case nr_Filhos
                        Case 0
                            DS_SituacaoFiscal_Total = DS_SituacaoFiscal_Total & " / Sem Dependentes"
                        Case Else
                            DS_SituacaoFiscal_Total = DS_SituacaoFiscal_Total & " / " & nr_Filhos & " Dependente(s)"
                    End Select
                End If

                Dim DS_TaxaIRSCalculada As Double = 0
                Dim DS_RetencaoIRS_Corrente As String = ""

                ' Only the Vencimento's own rate (Taxa) is used here. TaxaIRSDescontos and the
                ' monthly effective rate are not consulted, and no IRS label is built.
                Dim rowTaxaCategorias As DataRow = If(Trim(DS_Cf) = "", Nothing, dsTaxaEfetivaMensal.Tables(0).Select("CF = " & DS_Cf & "").FirstOrDefault)

                If rowTaxaCategorias IsNot Nothing Then
                    Dim Taxa As Double = UtilService.TryGetValue(Of Double)(rowTaxaCategorias("Taxa"), 0)
                    DS_TaxaIRSCalculada = Taxa
                End If
                ' Formatted as a percentage rounded to two decimals, and only when nonzero.
                If DS_TaxaIRSCalculada <> 0 Then
                    DS_RetencaoIRS_Corrente = System.Math.Round(DS_TaxaIRSCalculada * 100, 2) & " %"
                End If


                ' A single line with empty abono and discount fields and the stored total. The
                ' padding below brings it to four rows, provided dtRelatorio holds no rows when
                ' this pass starts.
                dtRelatorio.Rows.Add(DS_Nome, DS_Cf, DS_Indice, DS_VencimentoBase, "", 0, "", 0, DS_TotalAReceber, DS_Observacoes, DS_NumProc, DS_HorarioSemanal, DS_VencimentoHorario, DS_Categoria, DS_NIB, DS_SituacaoFiscal_Total, DS_RetencaoIRS_Corrente)


                'Adiciona linhas até 3 linhas vazias
                For i = dtRelatorio.Rows.Count To 3
                    dtRelatorio.Rows.Add(DS_Nome, DS_Cf, DS_Indice, DS_VencimentoBase, "", 0, "", 0, 0, "", DS_NumProc, DS_HorarioSemanal, DS_VencimentoHorario, DS_Categoria, DS_NIB, DS_SituacaoFiscal_Total, DS_RetencaoIRS_Corrente)
                Next

                ' Stored as a copy with MesTexto and FF added, as for the main receipts; the FF
                ' label comes from this Vencimento's own row.
                Dim dtRelatorio2 As New DataTable
                dtRelatorio2 = dtRelatorio.Copy()

                dtRelatorio2.Columns.Add("MesTexto", GetType(String))
                dtRelatorio2.Columns.Add("FF", GetType(String))

                'Preenche MesTexto com o mês que veio no parâmetro
                For Each row As DataRow In dtRelatorio2.Rows

                    row("MesTexto") = NomeMes
                    row("FF") = descFF

                Next
                dtRelatorio2.AcceptChanges()

                'Adiciona à lista de DataTable
                ListTabelas.Add(dtRelatorio2)
                ' Clearing here keeps the next receipt from inheriting these lines, which matters
                ' because the padding counts the existing rows.
                dtRelatorio.Rows.Clear()

            Next

            ' Tables are in build order: for each main-pass Vencimento, its receipt followed by
            ' any tables GenerateReciboVencimento_SFN appended, then the ds4 receipts in name
            ' order.
            Return ListTabelas

        End Function


    End Class

End Namespace
