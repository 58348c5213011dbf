' Builds the data for three payroll printouts of one school: two monthly maps that spread each
' Vencimento's amounts over a fixed number of entity columns, and an annual IRS relation per
' beneficiary. Both monthly functions follow the same path. A query filters rows by school, year,
' month and funding source, then by either a docência group or a list of vinculo ids. Up to N
' distinct type keys are collected into a header dictionary, which is padded with filler keys from
' 1000 upward. Each Vencimento's values are then summed per key, and the header is returned paired
' with a table sorted by name. The annual relation sums IRS file values grouped by name, income
' type and NIF, and adds a separate row for prior-year amounts.
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Avaliacoes
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Identity


Namespace Pessoal

    Partial Public Class ImpressoesService

        'Mapa 025 
        Public Function ImprimirMapa025(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal ListaIDVinculo As List(Of Integer), ByVal GrupoDocencia As String) As Dictionary(Of Dictionary(Of Integer, String), DataTable)

            ' The table has Numero, Nome, twenty Double columns EntidadeDescontos1 to
            ' EntidadeDescontos20 and Total. Each row is filled by position in the order of the
            ' dctDesc keys, so dctDesc must hold exactly 20 keys by the time rows are built.
            Dim DT As New DataTable
            Dim Util As New UtilService

            DT.Columns.Add("Numero", GetType(String))
            DT.Columns.Add("Nome", GetType(String))

            For n As Integer = 1 To 20
                DT.Columns.Add("EntidadeDescontos" & n, GetType(Double))
            Next
            DT.Columns.Add("Total", GetType(Double))

            DT.AcceptChanges()

            ' Joins each Vencimento to its deduction values, the deduction definition (type and
            ' name) and the person (process number). The WHERE, filter and ORDER BY clauses are
            ' appended afterwards as text with named parameters.
            Dim Query As String = DB.Select(Vencimento.Columns.Pk_Vencimento, DALPESSOAL.Pessoal.Columns.Numproc, Tables.Vencimento + "." + Vencimento.Columns.Nome, VencimentosDesconto.Columns.Valor, DALPESSOAL.Desconto.Columns.TipoDesconto, DALPESSOAL.Desconto.Columns.DescontoX) _
                        .From(Vencimento.Schema) _
                        .InnerJoin(VencimentosDesconto.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn) _
                        .InnerJoin(DALPESSOAL.Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn) _
                        .InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                        .BuildSqlStatement()

            Query += "WHERE (" + Vencimento.Fk_EscolaColumn.QualifiedName + " = @IDEscola) AND (" + Vencimento.AnoColumn.QualifiedName + " = @Ano) AND (" + Vencimento.MesColumn.QualifiedName + " = @Mes) " & _
                     "AND (" + Vencimento.FonteFinanciamentoColumn.QualifiedName + " = @FF) "
            ' With a group given, rows are filtered by the person's group and ListaIDVinculo is
            ' ignored. Otherwise they are filtered by the vinculo list through
            ' UtilService.BuildIN. The GrupoDocencia parameter is passed in both cases.
            If GrupoDocencia <> "" Then
                Query += "AND (" + DALPESSOAL.Pessoal.GrColumn.QualifiedName + " = @GrupoDocencia) "
            Else
                Query += "AND (" + Vencimento.Fk_VinculoColumn.QualifiedName + " IN " + UtilService.BuildIN(ListaIDVinculo, "") + ") "
            End If

            ' Zero values are excluded, so a deduction type that only ever has zero amounts gets
            ' no column.
            Query += "AND (" + VencimentosDesconto.ValorColumn.QualifiedName + " <> 0) "

            ' Ordering by the deduction's Ordem decides which types are met first, and therefore
            ' which twenty types get a column and in what column order.
            Query += "ORDER BY " + DALPESSOAL.Desconto.OrdemColumn.QualifiedName + " "

            Dim dt2 As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query _
                                                            , SQL.Parameter(Of Integer)("IDEscola", IDEscola) _
                                                            , SQL.Parameter(Of Integer)("Ano", Ano) _
                                                            , SQL.Parameter(Of Integer)("Mes", Mes) _
                                                            , SQL.Parameter(Of Integer)("FF", FF) _
                                                            , SQL.Parameter(Of String)("GrupoDocencia", GrupoDocencia))


            Dim dctDesc As New Dictionary(Of Integer, String)

            Dim listaFunc As New List(Of String)

            ' Each row is one deduction value of one Vencimento. Types 1 and 2 are labelled with a
            ' fixed category name; any other type keeps the name read from the Desconto column.
            For Each drTaxa As DataRow In dt2.Rows
                Dim Desconto As String = CStr(drTaxa("Desconto"))
                Select Case CInt(drTaxa("TipoDesconto"))
                    Case 1
                        Desconto = "SEGUROS"
                        Exit Select
                    Case 2
                        Desconto = "SINDICATOS"
                        Exit Select
                End Select

                ' Header keys are TipoDesconto values, and the first label seen for a type is
                ' kept. Types beyond the first 20 distinct ones get no column, and because totals
                ' only sum header keys, their amounts are left out of Total as well.
                If Not dctDesc.ContainsKey(CInt(drTaxa("TipoDesconto"))) And dctDesc.Count < 20 Then
                    dctDesc.Add(CInt(drTaxa("TipoDesconto")), Desconto)
                End If

                ' The '#'-joined string of Vencimento id, process number and name is the identity
                ' of one output row. List.Contains keeps the rows in first-seen order.
                Dim IDFuncID As String = CStr(drTaxa("PK_Vencimento")) & "#" & CStr(drTaxa("NumProc")) & "#" & CStr(drTaxa("Nome"))

                If Not listaFunc.Contains(IDFuncID) Then
                    listaFunc.Add(IDFuncID)
                End If


            Next

            ' Pads the header to 20 keys using 1000 plus the running count. For example, with 3
            ' real types, keys 1003 through 1019 are added. A filler column sums only rows whose
            ' type equals that number, so normally it shows 0.
            Dim i As Integer = dctDesc.Count
            Do While i <= 19
                dctDesc.Add(i + 1000, "")
                i = i + 1
            Loop

            ' For each Vencimento, the key is split back into id, number and name. Then, for every
            ' header key in dictionary order, the matching rows of dt2 are summed, skipping DBNull
            ' values.
            For x As Integer = 0 To listaFunc.Count - 1
                Dim Numero As String = ""
                Dim Nome As String = ""
                Dim linha As New List(Of String)
                Dim total As Double = 0.0

                Dim dadosTemp As String() = Split(listaFunc(x), "#")

                Numero = dadosTemp(1)
                Nome = dadosTemp(2)

                linha.Add(Numero)
                linha.Add(Nome)

                For Each x2 As Integer In dctDesc.Keys
                    Dim valor As Double = 0.0
                    ' The DataTable.Select filter is built by concatenating two integers: the
                    ' Vencimento id parsed from the key and the header key.
                    For Each DR As DataRow In dt2.Select("PK_Vencimento = " & CInt(dadosTemp(0)) & " AND TipoDesconto = " & x2 & "")
                        If DR("Valor") IsNot DBNull.Value Then
                            valor += CDbl(DR("Valor"))
                        End If

                    Next
                    ' Each column value is rounded to 2 places, but Total adds the unrounded
                    ' values and is rounded once at the end. It is therefore not computed from the
                    ' rounded column values.
                    linha.Add(UtilService.Arredonda(valor, 2))
                    total += valor
                Next
                linha.Add(UtilService.Arredonda(total, 2))

                DT.Rows.Add(linha.ToArray)
            Next

            DT.AcceptChanges()
            ' DefaultView with ToTable returns a copy of the rows ordered by Nome. The header
            ' dictionary is the only key of the returned dictionary, so callers take column labels
            ' from the key and rows from its value.
            Dim dv = DT.DefaultView
            dv.Sort = "Nome"

            ' <dictionary<NumEntidadesFixo, NomeEntidade>, DataTable>
            Dim dict As New Dictionary(Of Dictionary(Of Integer, String), DataTable)
            dict.Add(dctDesc, dv.ToTable())

            Return dict

        End Function

        Public Function ImprimirMapa025_B(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FF As Integer, ByVal ListaIDVinculo As List(Of Integer), ByVal GrupoDocencia As String) As Dictionary(Of Dictionary(Of Integer, String), DataTable)

            ' From 2018 on, all the work is handed to ImpressoesServiceNew.ImprimirMapa025_B_V2;
            ' the code below only runs for earlier years.
            If Ano >= 2018 Then
                Dim ServiceNew As New ImpressoesServiceNew
                Return ServiceNew.ImprimirMapa025_B_V2(IDEscola, Ano, Mes, FF, ListaIDVinculo, GrupoDocencia)
            End If

            ' Same layout as ImprimirMapa025, but with twelve entity columns. Values come from
            ' abono rows joined to TabelaRubrica instead of deduction rows.
            Dim DT As New DataTable
            Dim Util As New UtilService
            Dim RubricaService As New RubricasVencimentosService

            DT.Columns.Add("Numero", GetType(String))
            DT.Columns.Add("Nome", GetType(String))

            For n As Integer = 1 To 12
                DT.Columns.Add("EntidadeDescontos" & n, GetType(Double))
            Next
            DT.Columns.Add("Total", GetType(Double))

            DT.AcceptChanges()

            Dim Query As String = DB.Select(Vencimento.Columns.Pk_Vencimento, DALPESSOAL.Pessoal.Columns.Numproc, Tables.Vencimento + "." + Vencimento.Columns.Nome, VencimentosAbono.Columns.Valor, TabelaRubrica.Columns.TipoAbono, TabelaRubrica.Columns.CodigoInterno, TabelaRubrica.AbreviaturaColumn.QualifiedName) _
                        .From(Vencimento.Schema) _
                         .InnerJoin(VencimentosAbono.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn) _
                         .InnerJoin(TabelaRubrica.Pk_TabelaRubricaColumn, VencimentosAbono.Fk_AbonoColumn) _
                        .InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn) _
                        .BuildSqlStatement()

            Query += "WHERE (" + Vencimento.Fk_EscolaColumn.QualifiedName + " = @IDEscola) AND (" + Vencimento.AnoColumn.QualifiedName + " = @Ano) AND (" + Vencimento.MesColumn.QualifiedName + " = @Mes) " & _
                     "AND (" + Vencimento.FonteFinanciamentoColumn.QualifiedName + " = @FF) "
            If GrupoDocencia <> "" Then
                Query += "AND (" + DALPESSOAL.Pessoal.GrColumn.QualifiedName + " = @GrupoDocencia) "
            Else
                Query += "AND (" + Vencimento.Fk_VinculoColumn.QualifiedName + " IN " + UtilService.BuildIN(ListaIDVinculo, "") + ") "
            End If

            Query += "AND (" + VencimentosAbono.ValorColumn.QualifiedName + " <> 0) "

            ' Rows are ordered by the stored TipoAbono, before the regrouping below. A regrouped
            ' code therefore adds its -3 or -33 key at the point where its original type falls in
            ' that order.
            Query += "ORDER BY " + TabelaRubrica.TipoAbonoColumn.QualifiedName + " "

            Dim dt2 As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, Query _
                                                            , SQL.Parameter(Of Integer)("IDEscola", IDEscola) _
                                                            , SQL.Parameter(Of Integer)("Ano", Ano) _
                                                            , SQL.Parameter(Of Integer)("Mes", Mes) _
                                                            , SQL.Parameter(Of Integer)("FF", FF) _
                                                            , SQL.Parameter(Of String)("GrupoDocencia", GrupoDocencia))


            Dim dctDesc As New Dictionary(Of Integer, String)

            Dim listaFunc As New List(Of String)

            For Each drTaxa As DataRow In dt2.Rows

                ' A missing TipoAbono reads as 0 and a missing CodigoInterno as an empty string;
                ' both fall through the Select Case unchanged.
                Dim TipoDesconto As Integer = drTaxa.Try("TipoAbono", 0)
                Dim Desconto As String = drTaxa.Try(Of String)("CodigoInterno", "")
                ' The listed internal codes are merged under type -3 or -33. The row itself is
                ' rewritten so that the later dt2.Select on TipoAbono sums it under the merged
                ' key. Without the write-back, its amount would go to the column of its original
                ' type.
                Select Case Desconto

                    Case "ND230",
                         "ND240",
                         "ND620",
                         "ND630",
                         "D890",
                         "ND1010"

                        TipoDesconto = -3

                        drTaxa("TipoAbono") = TipoDesconto

                    Case "D900",
                        "ND1020"

                        TipoDesconto = -33

                        drTaxa("TipoAbono") = TipoDesconto

                End Select

                ' The column label comes from
                ' RubricasVencimentosService.GetSiglaAbonoParaImpressaoFolhas, using the possibly
                ' merged type and the rubric's abbreviation. Only the label computed for the first
                ' row of a key is kept.
                Dim DescontoX As String = RubricaService.GetSiglaAbonoParaImpressaoFolhas(TipoDesconto, drTaxa.Try(Of String)("Abreviatura", ""))

                ' At most twelve distinct types get a column; amounts of later types are missing
                ' from both the columns and Total.
                If Not dctDesc.ContainsKey(TipoDesconto) And dctDesc.Count < 12 Then
                    dctDesc.Add(TipoDesconto, DescontoX)
                End If

                Dim IDFuncID As String = CStr(drTaxa("PK_Vencimento")) & "#" & CStr(drTaxa("NumProc")) & "#" & CStr(drTaxa("Nome"))

                If Not listaFunc.Contains(IDFuncID) Then
                    listaFunc.Add(IDFuncID)
                End If


            Next

            ' Pads the header to exactly twelve keys. For example, 5 real types gain filler keys
            ' 1005 through 1011, whose columns normally sum to 0.
            Dim i As Integer = dctDesc.Count
            Do While i <= 11
                dctDesc.Add(i + 1000, "")
                i = i + 1
            Loop

            For x As Integer = 0 To listaFunc.Count - 1
                Dim Numero As String = ""
                Dim Nome As String = ""
                Dim linha As New List(Of String)
                Dim total As Double = 0.0

                Dim dadosTemp As String() = Split(listaFunc(x), "#")

                Numero = dadosTemp(1)
                Nome = dadosTemp(2)

                linha.Add(Numero)
                ' Unlike ImprimirMapa025, the name is passed through
                ' Util.ReduzNomeEColocaPriLetraMaiuscula. The final sort on Nome therefore orders
                ' by this reduced form.
                linha.Add(Util.ReduzNomeEColocaPriLetraMaiuscula(Nome))

                For Each x2 As Integer In dctDesc.Keys
                    Dim valor As Double = 0.0
                    For Each DR As DataRow In dt2.Select("PK_Vencimento = " & CInt(dadosTemp(0)) & " AND TipoAbono = " & x2 & "")
                        If DR("Valor") IsNot DBNull.Value Then
                            valor += CDbl(DR("Valor"))
                        End If

                    Next
                    linha.Add(UtilService.Arredonda(valor, 2))
                    total += valor
                Next
                linha.Add(UtilService.Arredonda(total, 2))

                DT.Rows.Add(linha.ToArray)
            Next

            DT.AcceptChanges()
            Dim dv = DT.DefaultView
            dv.Sort = "Nome"

            ' <dictionary<NumEntidadesFixo, NomeEntidade>, DataTable>
            Dim dict As New Dictionary(Of Dictionary(Of Integer, String), DataTable)
            dict.Add(dctDesc, dv.ToTable())

            Return dict

        End Function

        ''' <summary>
        ''' Annual IRS relation: one row per group of beneficiary name, income type and NIF. An
        ''' extra row is added for the group when it has prior-year amounts.
        ''' </summary>
        Public Function ImprimirMapaRelacaoAnualIRS(ByVal IDEscola As Integer, ByVal Ano As Integer) As DataTable

            Dim dt As New DataTable

            dt.Columns.Add("NIF", GetType(Integer))
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("Tributavel", GetType(Double))
            dt.Columns.Add("IRS", GetType(Double))
            dt.Columns.Add("SS", GetType(Double))
            dt.Columns.Add("Sindicato", GetType(Double))
            ' True marks the added row that carries prior-year income; main rows always get False.
            dt.Columns.Add("AnosAnteriores", GetType(Boolean))
            dt.Columns.Add("TaxaSuplementar_Tributavel", GetType(Double))
            dt.Columns.Add("TaxaSuplementar_IRS", GetType(Double))

            dt.AcceptChanges()

            Dim dsfic As New DataSet

            ' From 2014 on, only IRS files with Mes up to 12 are summed; for earlier years, every
            ' file of the year counts. Apart from that filter, the two queries are identical.
            If Ano >= 2014 Then
                dsfic = DB.Select(New SubSonic.Aggregate(FicheiroIRSValore.NomeBeneficiarioColumn, "Nome", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(FicheiroIRSValore.TipoRendimentoColumn, "TipoRend", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(FicheiroIRSValore.NifColumn, "NIF", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(FicheiroIRSValore.ValorAnosAnterioresColumn, "AnosAnteriores", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.RendimentosAnoColumn, "Tributavel", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.RetencaoAnoColumn, "Retencao", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.TributavelIRSSuplColumn, "TributavelExtra", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.DescontoIRSSuplColumn, "DescontoExtra", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.QuotizacaoSindicatosColumn, "Sindicatos", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.ContribuicoesADSEColumn, "ADSE", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.ContribuicoesCGAColumn, "CGA", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.ContribuicoesSSColumn, "SS", SubSonic.AggregateFunction.Sum)) _
                                    .From(FicheiroIR.Schema) _
                                    .InnerJoin(FicheiroIRSValore.Fk_FicheiroIRSColumn, FicheiroIR.Pk_FicheiroIRSColumn) _
                                    .Where(FicheiroIR.Columns.Fk_Escola).IsEqualTo(IDEscola).And(FicheiroIR.Columns.Ano).IsEqualTo(Ano).And(FicheiroIR.Columns.Mes).IsLessThanOrEqualTo(12) _
                                    .OrderAsc(FicheiroIRSValore.Columns.NomeBeneficiario) _
                                    .ExecuteDataSet()

            Else
                dsfic = DB.Select(New SubSonic.Aggregate(FicheiroIRSValore.NomeBeneficiarioColumn, "Nome", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(FicheiroIRSValore.TipoRendimentoColumn, "TipoRend", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(FicheiroIRSValore.NifColumn, "NIF", SubSonic.AggregateFunction.GroupBy),
                                  New SubSonic.Aggregate(FicheiroIRSValore.ValorAnosAnterioresColumn, "AnosAnteriores", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.RendimentosAnoColumn, "Tributavel", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.RetencaoAnoColumn, "Retencao", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.TributavelIRSSuplColumn, "TributavelExtra", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.DescontoIRSSuplColumn, "DescontoExtra", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.QuotizacaoSindicatosColumn, "Sindicatos", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.ContribuicoesADSEColumn, "ADSE", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.ContribuicoesCGAColumn, "CGA", SubSonic.AggregateFunction.Sum),
                                  New SubSonic.Aggregate(FicheiroIRSValore.ContribuicoesSSColumn, "SS", SubSonic.AggregateFunction.Sum)) _
                                    .From(FicheiroIR.Schema) _
                                    .InnerJoin(FicheiroIRSValore.Fk_FicheiroIRSColumn, FicheiroIR.Pk_FicheiroIRSColumn) _
                                    .Where(FicheiroIR.Columns.Fk_Escola).IsEqualTo(IDEscola).And(FicheiroIR.Columns.Ano).IsEqualTo(Ano) _
                                    .OrderAsc(FicheiroIRSValore.Columns.NomeBeneficiario) _
                                    .ExecuteDataSet()

            End If

            ' All sums are rounded to 2 places. The SS column is the rounded ADSE, CGA and SS
            ' contributions added together and rounded again.
            For Each dr As DataRow In dsfic.Tables(0).Rows

                Dim Nome As String = dr.Try("Nome", "")
                Dim TipoRend As String = dr.Try("TipoRend", "")
                Dim NIF As String = dr.Try("NIF", "")

                Dim Tributavel As Double = UtilService.Arredonda(dr.Try("Tributavel", 0.0), 2)
                Dim AnosAnteriores As Double = UtilService.Arredonda(dr.Try("AnosAnteriores", 0.0), 2)
                Dim Retencao As Double = UtilService.Arredonda(dr.Try("Retencao", 0.0), 2)
                Dim TributavelExtra As Double = UtilService.Arredonda(dr.Try("TributavelExtra", 0.0), 2)
                Dim DescontoExtra As Double = UtilService.Arredonda(dr.Try("DescontoExtra", 0.0), 2)
                Dim Sindicatos As Double = UtilService.Arredonda(dr.Try("Sindicatos", 0.0), 2)
                Dim ADSE As Double = UtilService.Arredonda(dr.Try("ADSE", 0.0), 2)
                Dim CGA As Double = UtilService.Arredonda(dr.Try("CGA", 0.0), 2)
                Dim SS As Double = UtilService.Arredonda(dr.Try("SS", 0.0), 2)
                Dim SSTOTAL As Double = UtilService.Arredonda(ADSE + CGA + SS, 2)


                ' A non-numeric NIF is stored as 0. Any income type other than "A" is appended in
                ' parentheses, so type "H" gives the name followed by " (H)".
                dt.Rows.Add(If(IsNumeric(NIF), CInt(NIF), 0),
                            Nome + If(Not TipoRend = "A", " (" + TipoRend + ")", ""),
                            Tributavel,
                            Retencao,
                            SSTOTAL,
                            Sindicatos,
                            False,
                            TributavelExtra,
                            DescontoExtra)

                ' A non-zero prior-year amount gets its own row: the name is marked " (AA)", the
                ' amount goes in Tributavel, the other values are zero and the flag is True. It is
                ' added directly after its main row.
                If AnosAnteriores <> 0 Then
                    dt.Rows.Add(If(IsNumeric(NIF), CInt(NIF), 0),
                                Nome + " (AA)",
                                AnosAnteriores,
                                0,
                                0,
                                0,
                                True,
                                0,
                                0)
                End If

                ' Changes are accepted after each group, so the returned table holds no pending
                ' row states.
                dt.AcceptChanges()

            Next

            Return dt

        End Function

    End Class

End Namespace
