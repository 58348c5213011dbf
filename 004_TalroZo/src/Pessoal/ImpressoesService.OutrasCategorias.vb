' Builds in-memory DataTables for printed payroll maps: per-category IRS withholding tables for
' one employee and year, per-beneficiary tables from IRS file lines, an ADSE contribution listing
' for one month and funding source, and a name/amount listing for one discount. Each function gets
' its data through a SubSonic query or a service, adds it up in memory, and fills tables by
' position with Rows.Add. The column order and the Rows.Add argument order must therefore change
' together. The list built by ImprimirMapa031_Novo_OutrasCategorias can be merged into one table
' by TratarIRSRetencaoGlobal.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core.Extensions.Data.DataRows
Imports MilaLia.Core.Extensions.Data.DataTables
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.UtilService
Imports SubSonic
Imports System.Data.SqlClient

Namespace Pessoal
    Partial Public Class ImpressoesService

#Region "Mapas de IRS - Retenção na Fonte"

#Region "Mapa - Outras Categorias - Dividir A3 A4"

        ''' <summary>
        ''' Returns one table per distinct TipoRendimento found for the employee, school and year,
        ''' in sorted code order. With ImpressaoRetencaoGlobal each table holds a single yearly
        ''' total row with Mes = 0. Otherwise each table holds twelve monthly rows. When the query
        ''' finds nothing, the result is an empty list.
        ''' </summary>
        Private Function ImprimirMapa031_Novo_OutrasCategorias(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal FKPessoal As Integer,
                                                               ByVal Dividir_A3_A4 As Boolean, ByVal ImpressaoRetencaoGlobal As Boolean) As List(Of DataTable)
            Dim r As New List(Of DataTable)
            Dim usrSrv As New UtilService

            ' Codes in this list are left out of the query. With Dividir_A3_A4 true, A3 and A4
            ' stay in and get their own tables; with it false they are excluded along with A and
            ' A16.
            Dim ListaCategoriasNaoTributaveis As List(Of String) =
                ({"A", "A16"}).ToList
            If Not Dividir_A3_A4 Then
                ListaCategoriasNaoTributaveis =
                ({"A", "A3", "A4", "A16"}).ToList
            End If

            Dim colPessoal As New DALPESSOAL.PessoalCollection

            ' Every value row is kept, so rows that are identical in every selected column are
            ' all summed.
            Dim ds As DataSet = DB.Select(FicheiroIRSValore.Columns.Fk_Pessoal, FicheiroIRSValore.Columns.TipoRendimento, FicheiroIR.Columns.Mes,
                                          FicheiroIRSValore.Columns.ValorAnosAnteriores, FicheiroIRSValore.Columns.RendimentosAno,
                                          FicheiroIRSValore.Columns.RetencaoAno, FicheiroIRSValore.Columns.DescontoIRSSupl,
                                          FicheiroIRSValore.Columns.ContribuicoesADSE, FicheiroIRSValore.Columns.ContribuicoesCGA,
                                          FicheiroIRSValore.Columns.ContribuicoesSS, FicheiroIRSValore.Columns.QuotizacaoSindicatos,
                                          FicheiroIRSValore.Columns.ContribuicoesFacultativas, FicheiroIRSValore.TipoRendimentoColumn.QualifiedName
                                          ).From(FicheiroIR.Schema) _
                                          .InnerJoin(FicheiroIRSValore.Fk_FicheiroIRSColumn, FicheiroIR.Pk_FicheiroIRSColumn) _
                                          .Where(FicheiroIR.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                          .And(FicheiroIR.Columns.Ano).IsEqualTo(Ano) _
                                          .And(FicheiroIRSValore.Columns.Fk_Pessoal).IsEqualTo(FKPessoal) _
                                          .And(FicheiroIR.Columns.Mes).IsNotEqualTo(0) _
                                          .And(FicheiroIRSValore.Columns.TipoRendimento).NotIn(ListaCategoriasNaoTributaveis) _
                                          .OrderAsc(FicheiroIR.Columns.Mes) _
                                          .ExecuteDataSet()

            If ds.Tables(0).Rows.Count = 0 Then
                Return r
            End If


            ' Sorting is by string, so "A10" comes before "A2"; the order of the returned tables
            ' follows this order.
            Dim ListaDeCategorias As List(Of String) = ds.Tables(0).Distinct(Of String)("TipoRendimento").ToList

            ListaDeCategorias.Sort()

            For j = 0 To ListaDeCategorias.Count - 1
                ' Rows.Add below fills these columns by position, so adding, removing or
                ' reordering a column shifts every later value.
                Dim DTIR As New DataTable
                DTIR.Columns.Add("Mes", GetType(Integer))
                DTIR.Columns.Add("TTributavel", GetType(Double))
                DTIR.Columns.Add("IRS", GetType(Double))
                DTIR.Columns.Add("Taxa_IRS", GetType(Double))
                DTIR.Columns.Add("SS", GetType(Double))
                DTIR.Columns.Add("Outros", GetType(Double))
                DTIR.Columns.Add("TAnosAnteriores", GetType(Double))
                DTIR.Columns.Add("TAnosAnterioresH", GetType(Double))
                DTIR.Columns.Add("TTributavelH", GetType(Double))
                DTIR.Columns.Add("TIRSH", GetType(Double))
                DTIR.Columns.Add("TIRSExtraH", GetType(Double))
                DTIR.Columns.Add("TContribuicoesH", GetType(Double))
                DTIR.Columns.Add("TSindicatosH", GetType(Double))
                DTIR.Columns.Add("TemPensoes", GetType(Boolean))
                DTIR.Columns.Add("Categoria", GetType(String))
                DTIR.Columns.Add("SS_Facultativo", GetType(Double))
                DTIR.Columns.Add("CampoExtra1", GetType(Double))
                DTIR.Columns.Add("CampoExtra3", GetType(String))
                DTIR.Columns.Add("CategoriaH", GetType(String))

                DTIR.AcceptChanges()
                If ImpressaoRetencaoGlobal Then
                    ' Labels the category for the report: TRIBUTÁVEL by default, ISENTO for A11 to
                    ' A19, NÃO SUJEITO for A5 and A20 to A23.
                    Dim CampoExtra3 As String = "TRIBUTÁVEL"

                    Select Case ListaDeCategorias(j)
                        Case "A11", "A12", "A13", "A14", "A15", "A16", "A17", "A18", "A19"
                            CampoExtra3 = "ISENTO"
                        Case "A5", "A20", "A21", "A22", "A23"
                            CampoExtra3 = "NÃO SUJEITO"
                    End Select

                    ' In this branch the totals run across all twelve months, giving one row per
                    ' category.
                    Dim AnosAnteriores, RendimentosMes, RetencaoMes, DescontoIRSSupl, ContribuicoesFacultativas, QuotizacaoSindicatos, TSSCGA, TSSADSE As Double

                    AnosAnteriores = 0
                    RendimentosMes = 0
                    RetencaoMes = 0
                    DescontoIRSSupl = 0
                    TSSCGA = 0
                    QuotizacaoSindicatos = 0
                    TSSADSE = 0
                    ContribuicoesFacultativas = 0

                    ' Only months 1 to 12 are read; the query already drops Mes = 0 rows, and any
                    ' other month value is never summed.
                    For m = 1 To 12
                        'Soma rendimento de todas as pensões do mesmo tipo e ano 
                        For Each row In ds.Tables(0).Select("FK_Pessoal = " & FKPessoal & " AND Mes = " & m & " AND TipoRendimento = '" & ListaDeCategorias(j) & "'")
                            AnosAnteriores += row.Try("ValorAnosAnteriores", 0.0) 'negativo encargos - positivo aumentos
                            RendimentosMes += row.Try("RendimentosAno", 0.0)
                            RetencaoMes += row.Try("RetencaoAno", 0.0)
                            DescontoIRSSupl += row.Try("DescontoIRSSupl", 0.0)
                            ' CGA and SS are added per row and passed through Arredonda before
                            ' being accumulated; the other amounts are only passed through
                            ' Arredonda once, on the final total.
                            TSSCGA += Arredonda(row.Try("ContribuicoesCGA", 0.0) + row.Try("ContribuicoesSS", 0.0), 2)
                            TSSADSE += row.Try("ContribuicoesADSE", 0.0)
                            ContribuicoesFacultativas += row.Try("ContribuicoesFacultativas", 0.0)
                            QuotizacaoSindicatos += row.Try("QuotizacaoSindicatos", 0.0)
                        Next
                    Next
                    ' Positional mapping: Mes 0, TTributavel = income, IRS = withholding, Taxa_IRS
                    ' = DescontoIRSSupl, SS = CGA+SS, Outros = union dues, TAnosAnteriores =
                    ' prior-year value, six zeroed H columns, TemPensoes False, Categoria,
                    ' SS_Facultativo = optional contributions, CampoExtra1 = ADSE, CampoExtra3 =
                    ' label, CategoriaH "H".
                    DTIR.Rows.Add(0, Arredonda(RendimentosMes, 2),
                                     Arredonda(RetencaoMes, 2),
                                     Arredonda(DescontoIRSSupl, 2),
                                     Arredonda(TSSCGA, 2),
                                     Arredonda(QuotizacaoSindicatos, 2),
                                     Arredonda(AnosAnteriores, 2), 0, 0, 0, 0, 0, 0, False, ListaDeCategorias(j), Arredonda(ContribuicoesFacultativas, 2), Arredonda(TSSADSE, 2), CampoExtra3, "H")
                    DTIR.AcceptChanges()
                Else

                    ' Always adds twelve rows, one per month, even when a month has no data; such
                    ' a month gets a zero-filled row.
                    For m = 1 To 12
                        'Soma rendimento de todas as pensões do mesmo tipo e ano 
                        Dim AnosAnteriores As Double = 0
                        Dim RendimentosMes As Double = 0
                        Dim RetencaoMes As Double = 0
                        Dim DescontoIRSSupl As Double = 0
                        Dim TSS As Double = 0
                        Dim QuotizacaoSindicatos As Double = 0

                        ' The filter text is built from the category codes returned by the query
                        ' itself; the FK_Pessoal condition repeats the query's own filter.
                        For Each row In ds.Tables(0).Select("FK_Pessoal = " & FKPessoal & " AND Mes = " & m & " AND TipoRendimento = '" & ListaDeCategorias(j) & "'")
                            AnosAnteriores += row.Try("ValorAnosAnteriores", 0.0) 'negativo encargos - positivo aumentos
                            RendimentosMes += row.Try("RendimentosAno", 0.0)
                            RetencaoMes += row.Try("RetencaoAno", 0.0)
                            DescontoIRSSupl += row.Try("DescontoIRSSupl", 0.0)
                            ' Unlike the global branch, ADSE is folded into SS here, and
                            ' SS_Facultativo, CampoExtra1 and CampoExtra3 are left as 0, 0 and "".
                            TSS += Arredonda(row.Try("ContribuicoesADSE", 0.0) + row.Try("ContribuicoesCGA", 0.0) + row.Try("ContribuicoesSS", 0.0), 2)
                            QuotizacaoSindicatos += row.Try("QuotizacaoSindicatos", 0.0)
                        Next
                        DTIR.Rows.Add(m, Arredonda(RendimentosMes, 2),
                                         Arredonda(RetencaoMes, 2),
                                         Arredonda(DescontoIRSSupl, 2),
                                         Arredonda(TSS, 2),
                                         Arredonda(QuotizacaoSindicatos, 2),
                                         Arredonda(AnosAnteriores, 2), 0, 0, 0, 0, 0, 0, False, ListaDeCategorias(j), 0, 0, "", "H")
                        DTIR.AcceptChanges()
                    Next
                End If
                r.Add(DTIR)
            Next
            Return r
        End Function

        ''' <summary>
        ''' Merges the per-category tables into one. The first table's Clone supplies the schema
        ''' without rows, so the list must hold at least one table. ImportRow then copies every row
        ''' in list order, so the category order is kept.
        ''' </summary>
        Private Function TratarIRSRetencaoGlobal(ByVal LDT As List(Of DataTable)) As DataTable
            Dim RDT As DataTable = LDT(0).Clone

            For k = 0 To LDT.Count - 1
                For Each row As DataRow In LDT(k).Rows
                    RDT.ImportRow(row)
                Next
            Next

            Return RDT

        End Function

        ''' <summary>
        ''' Builds one table per key, with one row per line, keyed by "name#NIF#street postcode".
        ''' Lines with the same key add their row to the table already under that key.
        ''' </summary>
        Public Function ImprimirMapa031c(ByVal L As List(Of DTOLinhaFicheiroIRS)) As Dictionary(Of String, DataTable)
            ' Result keys are built from the name, NIF and address below; each value is the table
            ' created for the first line with that key.
            Dim r As New Dictionary(Of String, DataTable)
            For Each LIRS In L
                Dim DTIR As New DataTable
                Dim RazaoSocial As String = LIRS.Nome_Funcionario
                Dim NIF As String = LIRS.NIF_Funcionario
                Dim Rua As String = "" ' ContabilidadeService
                Dim CodigoPostal As String = ""
                ' The address is looked up only for a numeric NIF other than "0". Otherwise Rua
                ' and CodigoPostal stay empty and the key ends in "# ". For example, name "X" with
                ' NIF "0" gives "X#0# ".
                If NIF <> "0" AndAlso IsNumeric(NIF) Then
                    Dim CService As New ContabilidadeService
                    With CService.GetMoradaFornecedorPeloNIF(NIF)
                        Rua = .Item1
                        CodigoPostal = .Item2
                    End With
                End If
                ' This layout differs from ImprimirMapa031_Novo_OutrasCategorias: it adds
                ' Taxa_Trib and PA and has no H columns except TTributavelH.
                DTIR.Columns.Add("Mes", GetType(Integer))
                DTIR.Columns.Add("TTributavel", GetType(Double))
                DTIR.Columns.Add("IRS", GetType(Double))
                DTIR.Columns.Add("Taxa_Trib", GetType(Double))
                DTIR.Columns.Add("Taxa_IRS", GetType(Double))
                DTIR.Columns.Add("SS", GetType(Double))
                DTIR.Columns.Add("SS_Facultativo", GetType(Double))
                DTIR.Columns.Add("PA", GetType(Double))
                DTIR.Columns.Add("Outros", GetType(Double))
                DTIR.Columns.Add("TAnosAnteriores", GetType(Double))
                DTIR.Columns.Add("TTributavelH", GetType(Double))
                DTIR.Columns.Add("Categoria", GetType(String))
                DTIR.Columns.Add("CampoExtra3", GetType(String))
                DTIR.Columns.Add("CampoExtra1", GetType(Double))
                DTIR.AcceptChanges()
                ' Positional mapping: Mes 0, TTributavel = Rendimentos_Ano, IRS = Retencao_Ano,
                ' Taxa_Trib 0, Taxa_IRS = Desconto_IRSSuplementar, SS = Contribuicao_Final,
                ' SS_Facultativo, PA and Outros 0, TAnosAnteriores, TTributavelH 0, Categoria =
                ' Tipo_Rendimento, CampoExtra3 always TRIBUTÁVEL, CampoExtra1 0.
                DTIR.Rows.Add(0, LIRS.Rendimentos_Ano, LIRS.Retencao_Ano, 0, LIRS.Desconto_IRSSuplementar, LIRS.Contribuicao_Final, LIRS._ContribuicoesFacultativas, 0, 0, LIRS.AnosAnteriores_Valor, 0, LIRS.Tipo_Rendimento, "TRIBUTÁVEL", 0)
                DTIR.AcceptChanges()
                Dim Chave As String = RazaoSocial & "#" & NIF & "#" & Rua & " " & CodigoPostal
                ' Every DTIR is built with the same columns, so ImportRow lines the values up.
                ' When the key already exists, the new table is only used to carry its one row
                ' over.
                If r.ContainsKey(Chave) Then
                    r(Chave).ImportRow(DTIR.Rows(0))
                Else
                    r.Add(Chave, DTIR)
                End If
            Next

            Return r

        End Function

#End Region

#End Region


#Region "Mapa da ADSE"

        ''' <summary>
        ''' Lists the month's ADSE file lines with signed, rounded amounts, taking the split for
        ''' funding source FF when it matches a known source. The grand total of the EP
        ''' contributions goes on the first row only.
        ''' </summary>
        Public Function ImprimirMapa035(ByVal IDEscola As Integer, Ano As Integer, Mes As Integer, ByVal FF As Integer) As DataTable
            Dim RTable As New DataTable
            Dim ADSEService As New ADSEService
            RTable.Columns.Add("NUB", GetType(String))
            RTable.Columns.Add("Nome", GetType(String))
            RTable.Columns.Add("Tipo", GetType(String))
            RTable.Columns.Add("Data", GetType(String))
            RTable.Columns.Add("FF", GetType(String))
            RTable.Columns.Add("Remuneracao", GetType(Double))
            RTable.Columns.Add("Desconto", GetType(Double))
            RTable.Columns.Add("EP", GetType(Double))
            RTable.Columns.Add("TotalEP", GetType(Double))
            RTable.AcceptChanges()
            Dim FicheiroADSE As DTOFicheiroADSE = ADSEService.DaFicheiroADSE(IDEscola, Ano, Mes, True, , )
            Dim TotalEP As Double = 0

            'pensões
            For Each ValorADSE As DTOLinhaFicheiroADSE In FicheiroADSE.FicheiroADSE_Valores
                ' Lines with Tipo_Movimento 9 are negated. For example, a Remuneracao_Final of
                ' 100.456 becomes -100.46, so these lines lower TotalEP.
                Dim k As Integer = 1
                If ValorADSE.Tipo_Movimento = 9 Then
                    k = -1
                End If
                Dim RemuneracaoValor As Double = Math.Round(k * ValorADSE.Remuneracao_Final, 2)
                Dim DescontoValor As Double = Math.Round(k * ValorADSE.Desconto_Final, 2)
                Dim ContribuicaoValor As Double = Math.Round(k * ValorADSE.Contribuicao_Final, 2)
                ' Defaults to the line's own funding source and its _Final totals; these are kept
                ' when FF matches none of the cases below.
                Dim FF123_242_111 As String = ValorADSE.Fonte_Financiamento

                ' Case expressions are tested in order and the first match wins. If GetFF_111 and
                ' GetFF_123 return the same value, the 111 split is used. Both 242 and
                ' GetFF_243(Ano) read the 242 fields.
                Select Case FF
                    Case FFService.GetFF_111(Ano)
                        RemuneracaoValor = Math.Round(k * ValorADSE.Remun111_Valor, 2)
                        DescontoValor = Math.Round(k * ValorADSE.Desconto111_Valor, 2)
                        ContribuicaoValor = Math.Round(k * ValorADSE.Contrib111_Valor, 2)
                        FF123_242_111 = FFService.GetFF_111(Ano)
                    Case FFService.GetFF_123(Ano, Mes)
                        RemuneracaoValor = Math.Round(k * ValorADSE.Remun123_Valor, 2)
                        DescontoValor = Math.Round(k * ValorADSE.Desconto123_Valor, 2)
                        ContribuicaoValor = Math.Round(k * ValorADSE.Contrib123_Valor, 2)
                        FF123_242_111 = FFService.GetFF_123(Ano, Mes)
                    Case 242, FFService.GetFF_243(Ano)
                        RemuneracaoValor = Math.Round(k * ValorADSE.Remun242_Valor, 2)
                        DescontoValor = Math.Round(k * ValorADSE.Desconto242_Valor, 2)
                        ContribuicaoValor = Math.Round(k * ValorADSE.Contrib242_Valor, 2)
                        FF123_242_111 = FF
                End Select

                ' Lines whose three chosen amounts all round to zero are left out of the table and
                ' the total.
                If RemuneracaoValor = 0 And DescontoValor = 0 And ContribuicaoValor = 0 Then
                Else
                    TotalEP += ContribuicaoValor
                    RTable.Rows.Add(ValorADSE.NUB_Beneficiario, ValorADSE.Nome_Beneficiario,
                                 ValorADSE.Tipo_Movimento, ValorADSE.AnoMes_Reporte, FF123_242_111, RemuneracaoValor, DescontoValor, ContribuicaoValor, 0)
                End If
            Next
            RTable.AcceptChanges()

            If RTable.Rows.Count > 0 Then
                ' Only row 0 carries the total; every other row's TotalEP stays 0. An empty table
                ' has no total anywhere.
                RTable.Rows(0)("TotalEP") = Math.Round(TotalEP, 2)
            End If

            Return RTable

        End Function

        ''' <summary>
        ''' Lists the name and amount of each nonzero salary line for the discount in the given
        ''' school and month. Names get the funding source and beneficiary numbers appended.
        ''' FKPessoalDesconto limits which linked lines are kept.
        ''' </summary>
        Public Function ImprimirMapa036(IDEscola As Integer, Ano As Integer, Mes As Integer, IDDesconto As Integer, ByVal JuntarFuncsADSE As Boolean, ByVal FKPessoalDesconto As Integer) As DataTable
            Dim DT As New DataTable
            Dim DSrv As New DescontosService
            Dim US As New UtilService
            Dim VencMMService As New VencimentoMultiMoedaService


            DT.Columns.Add("Nome", GetType(String))
            DT.Columns.Add("Importancia", GetType(Double))
            DT.AcceptChanges()

            Dim Desconto As New DALPESSOAL.Desconto(IDDesconto)

            Dim ADSE As Boolean = Desconto.TipoDesconto = 2
            ' For TipoDesconto 80, amounts are converted only when the school is multi-currency
            ' and a rate is found; a TaxaCambio of 0 leaves them unchanged.
            Dim Monospace As Boolean = Desconto.TipoDesconto = 80
            Dim TaxaCambio As Double = 0

            If Monospace AndAlso VencimentoMultiMoedaService.checkEscolaMultiMoeda() Then
                TaxaCambio = VencMMService.GetTaxaCambioMultiMoeda(IDEscola, Ano, Mes)
            End If

            Dim ListaIDDesconto As New List(Of Integer)
            ListaIDDesconto.Add(IDDesconto)

            ' Select Case True runs the first true case. TipoDesconto 3 or 33 with JuntarFuncsADSE
            ' adds a second discount ID, so lines of both discounts are listed together.
            Select Case True
                Case Desconto.TipoDesconto = 3 And JuntarFuncsADSE
                    ListaIDDesconto.Add(DSrv.DaIDDescontoADSEF)
                Case Desconto.TipoDesconto = 33 And JuntarFuncsADSE
                    ListaIDDesconto.Add(1)
                Case Else

            End Select

            ' Holds distinct pairs of person and beneficiary number for the listed discounts. A
            ' person with several numbers gets each one appended to the name.
            Dim dsMJ As DataSet = DB.Select("DISTINCT " & DALPESSOAL.PessoalDesconto.Columns.Fk_Pessoal, DALPESSOAL.PessoalDesconto.Columns.NumBeneficiario) _
                                  .From(DALPESSOAL.PessoalDesconto.Schema) _
                                  .Where(DALPESSOAL.PessoalDesconto.Columns.Fk_Desconto).In(ListaIDDesconto) _
                                  .ExecuteDataSet
            ' Salary lines of the month with a nonzero value for any listed discount, ordered by
            ' name. One person with several lines appears once per line.
            Dim ds As DataSet = DB.Select(DALPESSOAL.Vencimento.Columns.Fk_Pessoal, DALPESSOAL.Vencimento.Columns.Nome,
                                          DALPESSOAL.VencimentosDesconto.Columns.Valor, DALPESSOAL.Vencimento.Columns.FonteFinanciamento,
                                          DALPESSOAL.VencimentosDesconto.Fk_PessoalDescontoColumn.QualifiedName
                                  ).From(DALPESSOAL.Vencimento.Schema) _
                                   .InnerJoin(DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn, DALPESSOAL.Vencimento.Pk_VencimentoColumn) _
                                  .Where(DALPESSOAL.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                  .And(DALPESSOAL.Vencimento.Columns.Ano).IsEqualTo(Ano) _
                                  .And(DALPESSOAL.Vencimento.Columns.Mes).IsEqualTo(Mes) _
                                  .And(DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto).In(ListaIDDesconto) _
                                  .And(DALPESSOAL.VencimentosDesconto.Columns.Valor).IsNotEqualTo(0) _
                                  .OrderAsc(DALPESSOAL.Vencimento.Columns.Nome) _
                                  .ExecuteDataSet


            For Each row As DataRow In ds.Tables(0).Rows
                Dim Nome As String = US.TryGetValue(row("Nome"), "")
                Dim Valor As Double = US.TryGetValue(row("Valor"), 0.0)
                Dim FF As Integer = US.TryGetValue(row("FonteFinanciamento"), 0)

                ' A positive FKPessoalDesconto keeps only lines linked to it. Zero keeps only
                ' lines with no link; a null link counts as 0 through the Try default. A negative
                ' value keeps every line.
                If FKPessoalDesconto > 0 AndAlso row.Try("Fk_PessoalDesconto", 0) <> FKPessoalDesconto Then
                    Continue For
                ElseIf FKPessoalDesconto = 0 AndAlso row.Try("Fk_PessoalDesconto", 0) <> 0 Then
                    Continue For
                End If

                If Monospace AndAlso TaxaCambio <> 0 Then
                    ' For example, a Valor of 50 at a rate of 1.1 becomes 55.00.
                    Valor = Arredonda(Valor * TaxaCambio, 2)
                End If

                ' Lines with an empty name are dropped entirely, amount included.
                If Nome <> "" Then
                    ' For example, funding source 7 with beneficiary number "B1" gives "Name (FF
                    ' 7) (Nº B1)". No FF suffix is added when the source equals GetFF_111(Ano).
                    If FF <> FFService.GetFF_111(Ano) Then
                        Nome &= " (FF " & FF & ")"
                    End If

                    For Each r In dsMJ.Tables(0).Select("FK_Pessoal = " & row.Try("FK_Pessoal", 0) & "")
                        If r.Try("NumBeneficiario", "") <> "" Then
                            Nome &= " (Nº " & r.Try("NumBeneficiario", "") & ")"
                        End If
                    Next

                    DT.Rows.Add(Nome, Valor)
                End If
            Next
            DT.AcceptChanges()
            Return DT
        End Function

#End Region

    End Class
End Namespace
