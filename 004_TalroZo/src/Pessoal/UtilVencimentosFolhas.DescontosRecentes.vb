' Reads discount amounts linked to salary records (Vencimento) for one school and year, and
' optionally one month. The rows are limited to the given funding sources and discount types, then
' each row becomes a DTOGuiaDescontoVencimento appended to the caller's list. One of three queries
' runs: a year-wide aggregate when Mes is 0, a hand-built SQL text when FolhaUnica is set, or an
' aggregate filtered by IDVinculo that can retry by vínculo description. Every query returns the
' same logical columns, which the loop reads by name and splits by funding source and by the
' Docente flag.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports SubSonic

Namespace Pessoal
Partial Public Class UtilVencimentosFolhas

    ''' <summary>
    ''' Returns nothing; results go only into L, which the caller owns and which is never cleared
    ''' here, so repeated calls accumulate. When Mes is 0, IDVinculo, NomeVinculo, FolhaUnica and
    ''' IgnorarVinculoFolhaUnica have no effect. Each branch below replaces DT, so the table created
    ''' here is never read.
    ''' </summary>
    Public Sub DaValoresDescontosFolhaVencimentos_TCOM_PA_APartir2016(IDEscola As System.Int32, Ano As System.Int32, Mes As System.Int32, ByVal LFonteFinanc As List(Of Integer), IDVinculo As Integer, NomeVinculo As String, FolhaUnica As Boolean, ListaDescTComPA As List(Of Integer), ByVal L As List(Of DALDTOs.DTOGuiaDescontoVencimento), IgnorarVinculoFolhaUnica As Boolean)

        Dim DT As New DataTable
        ' Year-wide path: the filter has no month and no vínculo condition, so every vínculo for
        ' the year is summed into the same output.
        If Mes = 0 Then

            ' The primary key of VencimentosDesconto is one of the GroupBy columns, and each join
            ' goes from a foreign key to a primary key. So every group holds exactly one
            ' VencimentosDesconto row, and "Valor" is that row's own value, not a total across
            ' employees.
            DT = DALPESSOAL.DB.Select(
           New Aggregate(DALPESSOAL.Desconto.Pk_DescontoColumn, "IDDesconto", AggregateFunction.GroupBy),
           New Aggregate(DALPESSOAL.Desconto.DescontoXColumn, "Desconto", AggregateFunction.GroupBy),
           New Aggregate(DALPESSOAL.Desconto.DescricaoColumn, "Descricao", AggregateFunction.GroupBy),
           New Aggregate(DALPESSOAL.Desconto.TipoDescontoColumn, "TipoDesconto", AggregateFunction.GroupBy),
           New Aggregate(DALPESSOAL.Desconto.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
           New Aggregate(DALPESSOAL.VencimentosDesconto.ValorColumn, "Valor", AggregateFunction.Sum),
           New Aggregate(DALPESSOAL.Pessoal.NumprocColumn, "Processo", AggregateFunction.GroupBy),
           New Aggregate(DALPESSOAL.VencimentosDesconto.Pk_VencimentoDescontoColumn, "PKVencimentoDesconto", AggregateFunction.GroupBy),
           New Aggregate(DALPESSOAL.Vencimento.FonteFinanciamentoColumn, "FF", AggregateFunction.GroupBy),
         New Aggregate(DALPESSOAL.Pessoal.DocenteColumn, "Docente", AggregateFunction.GroupBy),
         New Aggregate(DALPESSOAL.VencimentosDesconto.Fk_PessoalDescontoColumn, "FKPessoalDesconto", AggregateFunction.GroupBy)
       ).From(DALPESSOAL.VencimentosDesconto.Schema).
            InnerJoin(DALPESSOAL.Desconto.Pk_DescontoColumn, DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn).
           InnerJoin(DALPESSOAL.Vencimento.Pk_VencimentoColumn, DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn).
           InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).
            Where(DALPESSOAL.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                     And(DALPESSOAL.Vencimento.Columns.Ano).IsEqualTo(Ano).
                     And(DALPESSOAL.Vencimento.Columns.FonteFinanciamento).In(LFonteFinanc).
          And(DALPESSOAL.Desconto.Columns.TipoDesconto).In(ListaDescTComPA).
                     OrderAsc(DALPESSOAL.Desconto.Columns.Ordem).
                      OrderAsc(DALPESSOAL.Desconto.Columns.DescontoX).
                      ExecuteDataSet.Tables(0)

        Else

            ' The SQL is built by hand on this path so that the vínculo condition can be left out,
            ' or written as an inequality, which the other queries do not do.
            If FolhaUnica Then
                Dim sSQL As String
                ' BuildSqlStatement renders only SELECT, FROM and the joins; WHERE, GROUP BY and
                ' ORDER BY are added as text below. The loop reads columns named IDDesconto,
                ' Processo, FF, FKPessoalDesconto, Valor, Descricao, TipoDesconto, Ordem, Docente
                ' and Desconto, so any change to the column expressions here must keep those
                ' names.
                sSQL = DALPESSOAL.DB.Select(
                    DALPESSOAL.Desconto.Pk_DescontoColumn.QualifiedName & " AS IDDesconto",
                    DALPESSOAL.Desconto.DescontoXColumn.QualifiedName,
                    DALPESSOAL.Desconto.DescricaoColumn.QualifiedName,
                    DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName,
                    DALPESSOAL.Desconto.OrdemColumn.QualifiedName,
                    "SUM(" & DALPESSOAL.VencimentosDesconto.ValorColumn.QualifiedName & ") AS Valor ",
                    DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & " AS Processo",
                    DALPESSOAL.VencimentosDesconto.Pk_VencimentoDescontoColumn.QualifiedName,
                    DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName & " AS FF",
                    DALPESSOAL.Pessoal.DocenteColumn.QualifiedName,
                    DALPESSOAL.VencimentosDesconto.Fk_PessoalDescontoColumn.QualifiedName & " AS FKPessoalDesconto "
                ).From(DALPESSOAL.VencimentosDesconto.Schema).
                    InnerJoin(DALPESSOAL.Desconto.Pk_DescontoColumn, DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn).
                    InnerJoin(DALPESSOAL.Vencimento.Pk_VencimentoColumn, DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn).
                    InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).
                    BuildSqlStatement()

                ' School, year and month are sent as parameters. The two integer lists are
                ' expanded inline by UtilService.BuildIN. Each fragment ends with a space so the
                ' next clause joins cleanly.
                sSQL += "WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) " &
"AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) " &
"AND (" & DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName & " IN " & UtilService.BuildIN(LFonteFinanc) & ") " &
"AND (" & DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaDescTComPA) & ") "

                ' When IgnorarVinculoFolhaUnica is True, no vínculo condition is added and all
                ' vínculos are summed together.
                If IgnorarVinculoFolhaUnica = False Then
                    If IDVinculo = 7 Then
                        'TIPO DE VÍNCULO: PESSOAL DOCENTE
                        sSQL += "AND (" & DALPESSOAL.Vencimento.Fk_VinculoColumn.QualifiedName & " = @IDVinculo) "
                    Else
                        ' Any IDVinculo other than 7 keeps every vínculo except 7. For example,
                        ' IDVinculo 3 returns rows for vínculos 1, 3, 5 and so on, not only
                        ' vínculo 3.
                        sSQL += "AND (" & DALPESSOAL.Vencimento.Fk_VinculoColumn.QualifiedName & " <> 7) "
                    End If
                End If

                ' Every non-summed column in the SELECT must appear in this GROUP BY, so a column
                ' added above must be added here too. As in the other queries, the
                ' VencimentosDesconto key in the list keeps one source row per group.
                sSQL += "GROUP BY " & DALPESSOAL.Desconto.Pk_DescontoColumn.QualifiedName & ", " & DALPESSOAL.Desconto.DescontoXColumn.QualifiedName & ", " & DALPESSOAL.Desconto.DescricaoColumn.QualifiedName & ", " & DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName & ", "
                sSQL += "" & DALPESSOAL.Desconto.OrdemColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDesconto.Pk_VencimentoDescontoColumn.QualifiedName & ", "
                sSQL += "" & DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName & ", " & DALPESSOAL.Pessoal.DocenteColumn.QualifiedName & ", " & DALPESSOAL.VencimentosDesconto.Fk_PessoalDescontoColumn.QualifiedName & " "

                ' Same ordering as the SubSonic queries, Ordem then DescontoX, so the rows arrive
                ' in the same order whichever path runs.
                sSQL += "ORDER BY " & DALPESSOAL.Desconto.OrdemColumn.QualifiedName & ", " & DALPESSOAL.Desconto.DescontoXColumn.QualifiedName & " "

                ' Runs on the Pessoal provider connection. @IDVinculo is always supplied, even
                ' when the text above does not use it.
                DT = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sSQL,
                                    SQL.Parameter("Ano", Ano),
                                    SQL.Parameter("IDEscola", IDEscola),
                                    SQL.Parameter("Mes", Mes),
                                    SQL.Parameter("IDVinculo", IDVinculo)
                                )

            Else

                ' Month path without FolhaUnica: the vínculo must match IDVinculo exactly. With
                ' IDVinculo -1, this first query usually finds nothing, which leads to the retry
                ' below.
                DT = DALPESSOAL.DB.Select(
                New Aggregate(DALPESSOAL.Desconto.Pk_DescontoColumn, "IDDesconto", AggregateFunction.GroupBy),
                New Aggregate(DALPESSOAL.Desconto.DescontoXColumn, "Desconto", AggregateFunction.GroupBy),
                New Aggregate(DALPESSOAL.Desconto.DescricaoColumn, "Descricao", AggregateFunction.GroupBy),
                New Aggregate(DALPESSOAL.Desconto.TipoDescontoColumn, "TipoDesconto", AggregateFunction.GroupBy),
                New Aggregate(DALPESSOAL.Desconto.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
                New Aggregate(DALPESSOAL.VencimentosDesconto.ValorColumn, "Valor", AggregateFunction.Sum),
                New Aggregate(DALPESSOAL.Pessoal.NumprocColumn, "Processo", AggregateFunction.GroupBy),
                New Aggregate(DALPESSOAL.VencimentosDesconto.Pk_VencimentoDescontoColumn, "PKVencimentoDesconto", AggregateFunction.GroupBy),
                New Aggregate(DALPESSOAL.Vencimento.FonteFinanciamentoColumn, "FF", AggregateFunction.GroupBy),
              New Aggregate(DALPESSOAL.Pessoal.DocenteColumn, "Docente", AggregateFunction.GroupBy),
              New Aggregate(DALPESSOAL.VencimentosDesconto.Fk_PessoalDescontoColumn, "FKPessoalDesconto", AggregateFunction.GroupBy)
            ).From(DALPESSOAL.VencimentosDesconto.Schema).
                 InnerJoin(DALPESSOAL.Desconto.Pk_DescontoColumn, DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn).
                InnerJoin(DALPESSOAL.Vencimento.Pk_VencimentoColumn, DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn).
                InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).
                 Where(DALPESSOAL.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                          And(DALPESSOAL.Vencimento.Columns.Ano).IsEqualTo(Ano).
                          And(DALPESSOAL.Vencimento.Columns.Mes).IsEqualTo(Mes).
                          And(DALPESSOAL.Vencimento.Columns.FonteFinanciamento).In(LFonteFinanc).
                        And(DALPESSOAL.Vencimento.Columns.Fk_Vinculo).IsEqualTo(IDVinculo).
                      And(DALPESSOAL.Desconto.Columns.TipoDesconto).In(ListaDescTComPA).
                          OrderAsc(DALPESSOAL.Desconto.Columns.Ordem).
                           OrderAsc(DALPESSOAL.Desconto.Columns.DescontoX).
                           ExecuteDataSet.Tables(0)

                ' The retry needs all three conditions: an empty result, IDVinculo equal to -1 and
                ' a non-empty NomeVinculo. Otherwise an empty DT simply produces no output.
                If DT.Rows.Count = 0 And IDVinculo = -1 And NomeVinculo <> "" Then
                    'PODE DAR O CASO DE ACABAR POR NÃO ENCONTRAR DADOS PARA AÍ PESQUISAR POR DESCRIÇÃO DO VÍNCULO

                    Dim ipkvinculo As Integer
                    Dim sDocente As String
                    ' The description is turned into a vínculo key and a Docente value, and the
                    ' retry query filters on both of them instead of IDVinculo.
                    ipkvinculo = GetPKVinculoPelaDescricaoFolha(NomeVinculo)
                    sDocente = CheckVinculoDocentePelaDescricaoFolha(NomeVinculo)

                    ' Same columns, joins and ordering as the query above; only the vínculo filter
                    ' changes, and the Docente condition is added.
                    DT = DALPESSOAL.DB.Select(
              New Aggregate(DALPESSOAL.Desconto.Pk_DescontoColumn, "IDDesconto", AggregateFunction.GroupBy),
              New Aggregate(DALPESSOAL.Desconto.DescontoXColumn, "Desconto", AggregateFunction.GroupBy),
              New Aggregate(DALPESSOAL.Desconto.DescricaoColumn, "Descricao", AggregateFunction.GroupBy),
              New Aggregate(DALPESSOAL.Desconto.TipoDescontoColumn, "TipoDesconto", AggregateFunction.GroupBy),
              New Aggregate(DALPESSOAL.Desconto.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
              New Aggregate(DALPESSOAL.VencimentosDesconto.ValorColumn, "Valor", AggregateFunction.Sum),
              New Aggregate(DALPESSOAL.Pessoal.NumprocColumn, "Processo", AggregateFunction.GroupBy),
              New Aggregate(DALPESSOAL.VencimentosDesconto.Pk_VencimentoDescontoColumn, "PKVencimentoDesconto", AggregateFunction.GroupBy),
              New Aggregate(DALPESSOAL.Vencimento.FonteFinanciamentoColumn, "FF", AggregateFunction.GroupBy),
            New Aggregate(DALPESSOAL.Pessoal.DocenteColumn, "Docente", AggregateFunction.GroupBy),
            New Aggregate(DALPESSOAL.VencimentosDesconto.Fk_PessoalDescontoColumn, "FKPessoalDesconto", AggregateFunction.GroupBy)
          ).From(DALPESSOAL.VencimentosDesconto.Schema).
               InnerJoin(DALPESSOAL.Desconto.Pk_DescontoColumn, DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn).
              InnerJoin(DALPESSOAL.Vencimento.Pk_VencimentoColumn, DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn).
              InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).
               Where(DALPESSOAL.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                        And(DALPESSOAL.Vencimento.Columns.Ano).IsEqualTo(Ano).
                        And(DALPESSOAL.Vencimento.Columns.Mes).IsEqualTo(Mes).
                        And(DALPESSOAL.Vencimento.Columns.FonteFinanciamento).In(LFonteFinanc).
                       And(DALPESSOAL.Vencimento.Columns.Fk_Vinculo).IsEqualTo(ipkvinculo).
                And(DALPESSOAL.Pessoal.Columns.Docente).IsEqualTo(sDocente).
                   And(DALPESSOAL.Desconto.Columns.TipoDesconto).In(ListaDescTComPA).
                     OrderAsc(DALPESSOAL.Desconto.Columns.Ordem).
              OrderAsc(DALPESSOAL.Desconto.Columns.DescontoX).
               ExecuteDataSet.Tables(0)

                End If

            End If

        End If

        ' The loops below go through discounts, then processes within each discount, then the
        ' matching rows. Each DataRow still yields its own DTO, so nothing is summed here and the
        ' grouping only sets the order in which DTOs are appended.
        Dim LDescontos = DT.Distinct("IDDesconto").ToList

        For i = 0 To LDescontos.Count - 1
            ' The DataTable.Select filter is built by joining strings. Processo is compared
            ' without quotes, so the filter depends on the process value reading as a number.
            Dim LProcessos = DT.Select("IDDesconto = " & LDescontos(i) & "").Distinct("Processo").ToList
            For p = 0 To LProcessos.Count - 1
                For Each dRow As DataRow In DT.Select("IDDesconto = " & LDescontos(i) & " AND Processo = " & LProcessos(p) & "")

                    ' Every accumulator is reset for each row. At most one funding-source trio is
                    ' filled per row, and the other six values stay 0.
                    Dim sNumProcesso As String = ""
                    Dim sDescontoLongo As String = ""
                    Dim iOrdem As Integer = 0
                    Dim dValorFF111TOT As Double = 0
                    Dim dValorFF111DOC As Double = 0
                    Dim dValorFF111NDOC As Double = 0
                    Dim dValorFF131TOT As Double = 0
                    Dim dValorFF131DOC As Double = 0
                    Dim dValorFF131NDOC As Double = 0
                    Dim dValorFF242TOT As Double = 0
                    Dim dValorFF242DOC As Double = 0
                    Dim dValorFF242NDOC As Double = 0

                    ' Each field is read through Try with the given fallback, so a missing key or
                    ' type becomes 0. A DTO with IPKPessoalDesconto 0 affects the process suffix
                    ' below for 2025 and later.
                    Dim IPKPessoalDesconto As Integer = dRow.Try("FKPessoalDesconto", 0)
                    Dim iFF As Integer
                    Dim IFKDesconto As Integer = dRow.Try("IDDesconto", 0)
                    Dim ITipoDesconto As Integer = dRow.Try("TipoDesconto", 0)
                    Dim dValor As Double = dRow.Try(Of Double)("Valor", 0)
                    iFF = dRow.Try("FF", 0)


                    ' The funding-source codes come from services keyed by year, and the GetFF_123
                    ' code also depends on the month. The checks run in order, so if two services
                    ' return the same code, the earlier branch wins. Example: FF matches
                    ' GetFF_111(Ano), Docente is "S" and Valor is 50.0, giving FF111DOC 50,
                    ' FF111TOT 50 and FF111NDOC 0.
                    If iFF = FFService.GetFF_111(Ano) Then

                        ' Docente is trimmed before the comparison; any value other than "S",
                        ' including the empty fallback, counts as non-docente.
                        If Trim(dRow.Try("Docente", "")) = "S" Then
                            'docente
                            dValorFF111DOC = dRow.Try(Of Double)("Valor", 0)
                        Else
                            'Não docente
                            dValorFF111NDOC = dRow.Try(Of Double)("Valor", 0)
                        End If
                        ' The total always equals the row value, whichever split received it. A
                        ' row whose FF matches none of the three codes keeps all nine values at 0
                        ' but is still added when Valor is not 0.
                        dValorFF111TOT = dRow.Try(Of Double)("Valor", 0)

                    ElseIf iFF = FFService.GetFF_123(Ano, Mes) Then

                        ' In a year-wide call Mes is 0, so the code this branch matched against
                        ' was computed with month 0.
                        If Trim(dRow.Try("Docente", "")) = "S" Then
                            'docente
                            dValorFF131DOC = dRow.Try(Of Double)("Valor", 0)
                        Else
                            'Não docente
                            dValorFF131NDOC = dRow.Try(Of Double)("Valor", 0)
                        End If
                        dValorFF131TOT = dRow.Try(Of Double)("Valor", 0)


                    ElseIf iFF = UtilVencimentosService.GetFF242(Ano) Then
                        'até Nov2018 é de 121 a partir de 2019 passou a ser 242
                        If Trim(dRow.Try("Docente", "")) = "S" Then
                            'docente
                            dValorFF242DOC = dRow.Try(Of Double)("Valor", 0)
                        Else
                            'Não docente
                            dValorFF242NDOC = dRow.Try(Of Double)("Valor", 0)
                        End If
                        dValorFF242TOT = dRow.Try(Of Double)("Valor", 0)

                    Else
                    End If

                    sDescontoLongo = dRow.Try("Descricao", "")

                    ' sNumProcesso starts with the Desconto column text, and the process suffix is
                    ' appended to it.
                    If Not dRow("Desconto") Is System.DBNull.Value Then
                        sNumProcesso = CStr(dRow.Item("Desconto"))
                    End If

                    If Not dRow("Processo") Is System.DBNull.Value Then
                        ' From 2025 onward, the suffix is added only when FKPessoalDesconto is
                        ' positive; before 2025, any non-null Processo adds it. Example: Desconto
                        ' "X" and Processo 123 give "X" in 2025 with a key of 0, and "X - Proc.
                        ' 123" in 2024.
                        If Ano >= 2025 Then
                            If IPKPessoalDesconto > 0 Then
                                sNumProcesso += " - Proc. " & CStr(dRow.Item("Processo"))
                            End If
                        ElseIf Ano < 2025 Then
                            sNumProcesso += " - Proc. " & CStr(dRow.Item("Processo"))
                        End If
                    End If

                    iOrdem = dRow.Try("Ordem", 0)

                    ' Only rows whose Valor is exactly 0 are skipped; negative values are kept.
                    If dValor <> 0 Then

                        ' All amounts are rounded to two places by UtilService.Arredonda.
                        ' Arguments are positional: dValor is seventh, followed by the FF111,
                        ' FF131 and FF242 totals, then the process text, description and order.
                        ' After those come the docente trio, then the non-docente trio, with
                        ' IPKPessoalDesconto second to last. Most of these values are Doubles, so
                        ' reordering them would compile but silently swap amounts.
                        L.Add(New DALDTOs.DTOGuiaDescontoVencimento(0, IFKDesconto, ITipoDesconto, "", "", 0, UtilService.Arredonda(dValor, 2), "", False, UtilService.Arredonda(dValorFF111TOT, 2), UtilService.Arredonda(dValorFF131TOT, 2), UtilService.Arredonda(dValorFF242TOT, 2), 0, sNumProcesso, sDescontoLongo, iOrdem, UtilService.Arredonda(dValorFF111DOC, 2), UtilService.Arredonda(dValorFF131DOC, 2), UtilService.Arredonda(dValorFF242DOC, 2), 0, UtilService.Arredonda(dValorFF111NDOC, 2), UtilService.Arredonda(dValorFF131NDOC, 2), UtilService.Arredonda(dValorFF242NDOC, 2), 0, 0, "", "", IPKPessoalDesconto, Nothing))

                    End If

                Next
            Next
        Next

    End Sub

End Class
End Namespace
