' Builds discount lines for one school, year and month, and appends one DTOGuiaDescontoVencimento
' per discount and process number to the caller's list L. Years after 2016, and 2016 months
' outside a fixed set of codes, go to DaValoresDescontosFolhaVencimentos_TCOM_PA_APartir2016. The
' rest are read here with SubSonic aggregate queries over VencimentosDesconto joined to Desconto,
' Vencimento and Pessoal. Mes, FolhaUnica and IDVinculo decide which query runs, and a second
' query looks the link up by name when the first finds nothing. The rows are then grouped in
' memory by discount and process, and their values are split by funding source and by the Docente
' flag.
Imports System.Collections.Generic
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Utilizadores
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports SubSonic


Namespace Pessoal
Partial Public Class UtilVencimentosFolhas
    ''' <summary>
    ''' LFonteFinanc and ListaDescTComPA become SQL IN filters on funding source and discount type.
    ''' This method only appends to L and never clears it, so the caller's existing entries stay.
    ''' IgnorarVinculoFolhaUnica is used only when the call is passed on to the 2016-onwards method.
    ''' </summary>
    Public Sub DaValoresDescontosFolhaVencimentos_TCOM_PA(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal LFonteFinanc As List(Of Integer), ByVal IDVinculo As Integer, ByVal NomeVinculo As String, ByVal FolhaUnica As Boolean, ByVal ListaDescTComPA As List(Of Integer), ByVal L As List(Of DTOGuiaDescontoVencimento), ByVal IgnorarVinculoFolhaUnica As Boolean)
        ' 2019.01.29 - folhas processadas pelo web service vao buscar os valores para o relatorio nesta funcao (no novo modelo) - relatorio Pagamento Secretaria
        ' 2016.10.17
        Select Case Ano
            ' Select Case runs only the first branch that matches, so 2016 is never checked
            ' against Is > 2016. A 2016 month that is in the list leaves the Select without
            ' returning and goes on to the queries below, and so does any year before 2016.
            Case 2016
                ' For example, Ano = 2016 with Mes = 6 is not in the list and is handed over,
                ' while Mes = 21 stays on this path.
                If Not {1, 21, 31, 2, 22, 32, 3, 23, 33, 4, 24, 34, 5, 25, 35}.Contains(Mes) Then
                    DaValoresDescontosFolhaVencimentos_TCOM_PA_APartir2016(IDEscola, Ano, Mes, LFonteFinanc, IDVinculo, NomeVinculo, FolhaUnica, ListaDescTComPA, L, IgnorarVinculoFolhaUnica)
                    Return
                End If
            ' Every later year is handed over no matter what Mes is, including Mes = 0.
            Case Is > 2016
                DaValoresDescontosFolhaVencimentos_TCOM_PA_APartir2016(IDEscola, Ano, Mes, LFonteFinanc, IDVinculo, NomeVinculo, FolhaUnica, ListaDescTComPA, L, IgnorarVinculoFolhaUnica)
                Return
        End Select

        Dim DT As New System.Data.DataSet
        Dim pkVinculoPelaDescricao As Integer
        Dim pkVinculoPelaDescricao_eDocente As String

        ' Mes = 0 reads the whole year, with no month or link filter, so every link and month of
        ' the school is summed together.
        If Mes = 0 Then
            ' Because the grouping includes PKVencimentoDesconto, rows are not merged across
            ' separate discount records. The totals per discount and process are built in the
            ' loops below instead. Rows come back ordered by Ordem, then DescontoX.
            DT = GalmelioDal.DALPESSOAL.DB.Select(New Aggregate(Desconto.Pk_DescontoColumn, "IDDesconto", AggregateFunction.GroupBy),
                            New Aggregate(Desconto.DescontoXColumn, "Desconto", AggregateFunction.GroupBy),
                            New Aggregate(Desconto.DescricaoColumn, "Descricao", AggregateFunction.GroupBy),
                            New Aggregate(Desconto.TipoDescontoColumn, "TipoDesconto", AggregateFunction.GroupBy),
                            New Aggregate(Desconto.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
                            New Aggregate(VencimentosDesconto.ValorColumn, "Valor", AggregateFunction.Sum),
                            New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn, "Processo", AggregateFunction.GroupBy),
                            New Aggregate(VencimentosDesconto.Pk_VencimentoDescontoColumn, "PKVencimentoDesconto", AggregateFunction.GroupBy),
                            New Aggregate(Vencimento.FonteFinanciamentoColumn, "FF", AggregateFunction.GroupBy),
                            New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn, "Docente", AggregateFunction.GroupBy)).From(VencimentosDesconto.Schema).
                            InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosDesconto.Fk_VencimentoColumn).
                            InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).
                            Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Vencimento.Columns.Ano).IsEqualTo(Ano).
                            And(Vencimento.Columns.FonteFinanciamento).In(LFonteFinanc). _
                            And(Desconto.Columns.TipoDesconto).In(ListaDescTComPA). _
                            OrderAsc(Desconto.Columns.Ordem). _
                            OrderAsc(Desconto.Columns.DescontoX).
                            ExecuteDataSet()
        Else
            ' FolhaUnica filters by month but not by link, so all links of the school in that
            ' month are returned together.
            If FolhaUnica Then
                DT = GalmelioDal.DALPESSOAL.DB.Select(New Aggregate(Desconto.Pk_DescontoColumn, "IDDesconto", AggregateFunction.GroupBy),
                                 New Aggregate(Desconto.DescontoXColumn, "Desconto", AggregateFunction.GroupBy),
                                 New Aggregate(Desconto.DescricaoColumn, "Descricao", AggregateFunction.GroupBy),
                                 New Aggregate(Desconto.TipoDescontoColumn, "TipoDesconto", AggregateFunction.GroupBy),
                                 New Aggregate(Desconto.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
                                 New Aggregate(VencimentosDesconto.ValorColumn, "Valor", AggregateFunction.Sum),
                                 New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn, "Processo", AggregateFunction.GroupBy),
                                 New Aggregate(VencimentosDesconto.Pk_VencimentoDescontoColumn, "PKVencimentoDesconto", AggregateFunction.GroupBy),
                                 New Aggregate(Vencimento.FonteFinanciamentoColumn, "FF", AggregateFunction.GroupBy),
                                 New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn, "Docente", AggregateFunction.GroupBy)).From(VencimentosDesconto.Schema).
                                                InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).
                                                InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosDesconto.Fk_VencimentoColumn).
                                                InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).
                                                Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                                                And(Vencimento.Columns.Ano).IsEqualTo(Ano).
                                                And(Vencimento.Columns.Mes).IsEqualTo(Mes).
                                                And(Vencimento.Columns.FonteFinanciamento).In(LFonteFinanc).
                                                And(Desconto.Columns.TipoDesconto).In(ListaDescTComPA).
                                                OrderAsc(Desconto.Columns.Ordem). _
                                                OrderAsc(Desconto.Columns.DescontoX).
                                                ExecuteDataSet()
            Else

                ' Without FolhaUnica, the month is narrowed to the single link IDVinculo.
                DT = GalmelioDal.DALPESSOAL.DB.Select(New Aggregate(Desconto.Pk_DescontoColumn, "IDDesconto", AggregateFunction.GroupBy),
                            New Aggregate(Desconto.DescontoXColumn, "Desconto", AggregateFunction.GroupBy),
                            New Aggregate(Desconto.DescricaoColumn, "Descricao", AggregateFunction.GroupBy),
                            New Aggregate(Desconto.TipoDescontoColumn, "TipoDesconto", AggregateFunction.GroupBy),
                            New Aggregate(Desconto.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
                            New Aggregate(VencimentosDesconto.ValorColumn, "Valor", AggregateFunction.Sum),
                            New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn, "Processo", AggregateFunction.GroupBy),
                            New Aggregate(VencimentosDesconto.Pk_VencimentoDescontoColumn, "PKVencimentoDesconto", AggregateFunction.GroupBy),
                            New Aggregate(Vencimento.FonteFinanciamentoColumn, "FF", AggregateFunction.GroupBy),
                            New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn, "Docente", AggregateFunction.GroupBy)).From(VencimentosDesconto.Schema).
                              InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).
                              InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosDesconto.Fk_VencimentoColumn).
                              InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).
                              Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                              And(Vencimento.Columns.Ano).IsEqualTo(Ano).
                              And(Vencimento.Columns.Mes).IsEqualTo(Mes).
                              And(Vencimento.Columns.FonteFinanciamento).In(LFonteFinanc).
                              And(Vencimento.Columns.Fk_Vinculo).IsEqualTo(IDVinculo).
                              And(Desconto.Columns.TipoDesconto).In(ListaDescTComPA).
                              OrderAsc(Desconto.Columns.Ordem). _
                              OrderAsc(Desconto.Columns.DescontoX).
                              ExecuteDataSet()

                ' This fallback runs only when the link query found nothing, no link id was given
                ' (-1) and a link name was supplied. The link id and the teacher flag are then
                ' worked out from the name.
                If DT.Tables(0).Rows.Count = 0 And IDVinculo = -1 And NomeVinculo <> "" Then
                    pkVinculoPelaDescricao = GetPKVinculoPelaDescricaoFolha(NomeVinculo)
                    pkVinculoPelaDescricao_eDocente = CheckVinculoDocentePelaDescricaoFolha(NomeVinculo)
                    ' Unlike the other queries, this one also filters on Pessoal.Docente, so only
                    ' staff whose flag equals the value derived from NomeVinculo are included.
                    DT = GalmelioDal.DALPESSOAL.DB.Select(New Aggregate(Desconto.Pk_DescontoColumn, "IDDesconto", AggregateFunction.GroupBy),
                                    New Aggregate(Desconto.DescontoXColumn, "Desconto", AggregateFunction.GroupBy),
                                    New Aggregate(Desconto.DescricaoColumn, "Descricao", AggregateFunction.GroupBy),
                                    New Aggregate(Desconto.TipoDescontoColumn, "TipoDesconto", AggregateFunction.GroupBy),
                                    New Aggregate(Desconto.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
                                    New Aggregate(VencimentosDesconto.ValorColumn, "Valor", AggregateFunction.Sum),
                                    New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.NumprocColumn, "Processo", AggregateFunction.GroupBy),
                                    New Aggregate(VencimentosDesconto.Pk_VencimentoDescontoColumn, "PKVencimentoDesconto", AggregateFunction.GroupBy),
                                    New Aggregate(Vencimento.FonteFinanciamentoColumn, "FF", AggregateFunction.GroupBy),
                                    New Aggregate(GalmelioDal.DALPESSOAL.Pessoal.DocenteColumn, "Docente", AggregateFunction.GroupBy)).From(VencimentosDesconto.Schema).
                                  InnerJoin(Desconto.Pk_DescontoColumn, VencimentosDesconto.Fk_DescontoColumn).
                                  InnerJoin(Vencimento.Pk_VencimentoColumn, VencimentosDesconto.Fk_VencimentoColumn).
                                  InnerJoin(GalmelioDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, Vencimento.Fk_PessoalColumn).
                                  Where(Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola).
                                  And(Vencimento.Columns.Ano).IsEqualTo(Ano).
                                  And(Vencimento.Columns.Mes).IsEqualTo(Mes).
                                  And(Vencimento.Columns.FonteFinanciamento).In(LFonteFinanc).
                                  And(Vencimento.Columns.Fk_Vinculo).IsEqualTo(pkVinculoPelaDescricao).
                                  And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente).IsEqualTo(pkVinculoPelaDescricao_eDocente).
                                  And(Desconto.Columns.TipoDesconto).In(ListaDescTComPA).
                                  OrderAsc(Desconto.Columns.Ordem). _
                                  OrderAsc(Desconto.Columns.DescontoX).
                                  ExecuteDataSet()
                End If
            End If
        End If

        ' These accumulators hold the values for one discount-and-process pair. Each is reset at
        ' the start of every inner iteration so amounts never carry over between pairs.
        Dim ValorTot_FF111 As Double
        Dim ValorTot_FF242 As Double
        Dim ValorFF111_Doc As Double = 0
        Dim ValorFF111_NaoDoc As Double = 0
        Dim ValorFF242_Doc As Double = 0
        Dim ValorFF242_NaoDoc As Double = 0
        Dim Descricao As String
        Dim TipoDesconto As Integer
        Dim ListaVencimentos As List(Of Integer)
        Dim LstNrProcessos As List(Of Integer)
        Dim PkDesconto As Integer
        Dim HigherTot As Double
        Dim Descricao_1 As String
        Dim TipoDesconto_1 As Integer

        ' ListaVencimentos holds the distinct discount ids in the result, and each id drives one
        ' outer iteration.
        ListaVencimentos = DT.Tables(0).Distinct("IDDesconto").ToList()
        For iCntL_1 As Integer = 0 To ListaVencimentos.Count - 1
            ' These are the distinct process numbers for the current discount, so each
            ' discount-and-process pair yields at most one output line.
            LstNrProcessos = DT.Tables(0).Select("IDDesconto = " & ListaVencimentos(iCntL_1)).Distinct("Processo").ToList()
            For iCntL_2 As Integer = 0 To LstNrProcessos.Count - 1
                PkDesconto = 0
                TipoDesconto = 0
                HigherTot = 0
                Descricao = ""
                Descricao_1 = ""
                TipoDesconto_1 = 0
                ValorTot_FF111 = 0
                ValorFF111_Doc = 0
                ValorFF111_NaoDoc = 0
                ValorTot_FF242 = 0
                ValorFF242_Doc = 0
                ValorFF242_NaoDoc = 0

                ' These are the rows of the current pair. With Mes = 0 they can span several
                ' months, and with FolhaUnica several links; all of them are summed into one line.
                For Each VencimentosRow In DT.Tables(0).Select("IDDesconto = " & ListaVencimentos(iCntL_1) & " AND Processo = " & LstNrProcessos(iCntL_2) & "")
                    ' Every row overwrites PkDesconto and TipoDesconto. All rows share the same
                    ' IDDesconto, so PkDesconto stays the same, and TipoDesconto keeps the last
                    ' row's value.
                    PkDesconto = VencimentosRow.Try("IDDesconto", 0)
                    TipoDesconto = VencimentosRow.Try("TipoDesconto", 0)
                    ' HigherTot counts every row whatever its funding source. Codes other than the
                    ' two below still raise the total without showing up in any split.
                    HigherTot += VencimentosRow.Try("Valor", 0R)
                    ' Example: rows of 100 (FF111, Docente S), 50 (FF111, other) and 30 (FF242, S)
                    ' give HigherTot 180, an FF111 total of 150 split 100/50, and an FF242 total
                    ' of 30 split 30/0.
                    Select Case VencimentosRow.Try("FF", 0)
                        ' Both case values are worked out for the given year on every row. If the
                        ' two calls returned the same code, the FF111 branch would be taken,
                        ' because Select Case stops at the first match.
                        Case GLOBAL_.FFService.GetFF_111(Ano, "")
                            ' Only a trimmed "S" counts as a teacher; any other value goes to the
                            ' non-teacher amount.
                            If Trim(VencimentosRow.Try("Docente", "")) = "S" Then
                                ValorFF111_Doc += VencimentosRow.Try("Valor", 0R)
                            Else
                                ValorFF111_NaoDoc += VencimentosRow.Try("Valor", 0R)
                            End If
                            ValorTot_FF111 += VencimentosRow.Try("Valor", 0R)
                        ' The FF242 code is also year-dependent and gets the same
                        ' teacher/non-teacher split as FF111.
                        Case UtilVencimentosService.GetFF242(Ano)
                            If Trim(VencimentosRow.Try("Docente", "")) = "S" Then
                                ValorFF242_Doc += VencimentosRow.Try("Valor", 0R)
                            Else
                                ValorFF242_NaoDoc += VencimentosRow.Try("Valor", 0R)
                            End If
                            ValorTot_FF242 += VencimentosRow.Try("Valor", 0R)
                        ' Rows with any other funding source are counted only in HigherTot.
                        Case Else
                            ' nada a fazer
                    End Select
                    ' The text fields come from the last row of the group. Descricao_1 takes the
                    ' Descricao column, while Descricao is built from the Desconto code plus the
                    ' process number.
                    Descricao_1 = VencimentosRow.Try("Descricao", "")
                    ' The Desconto code is read directly and only when it is not DBNull.
                    If VencimentosRow("Desconto") IsNot DBNull.Value Then
                        Descricao = VencimentosRow("Desconto")
                    End If
                    If VencimentosRow("Processo") IsNot DBNull.Value Then
                        ' For example, a Desconto value of X with process 123 gives "X - Proc.
                        ' 123".
                        Descricao = Descricao & " - Proc. " & VencimentosRow("Processo")
                    End If
                    ' TipoDesconto_1 takes the Ordem column, not the discount type.
                    TipoDesconto_1 = VencimentosRow.Try("Ordem", 0)
                Next
                ' A pair whose values add up to zero produces no line, and that includes positive
                ' and negative entries that cancel out.
                If HigherTot <> 0 Then
                    ' The amounts go through UtilService.Arredonda with 2 only here, after
                    ' summing, so it is applied once per total rather than once per row. The
                    ' constructor's other positions get literal zeros, empty strings, False and
                    ' Nothing.
                    L.Add(New DTOGuiaDescontoVencimento(0,
                                                                    PkDesconto,
                                                                    TipoDesconto,
                                                                    "", "",
                                                                    0,
                                                                    UtilService.Arredonda(HigherTot, 2),
                                                                    "", False,
                                                                    UtilService.Arredonda(ValorTot_FF111, 2),
                                                                    0,
                                                                    UtilService.Arredonda(ValorTot_FF242, 2),
                                                                    0, Descricao, Descricao_1, TipoDesconto_1,
                                                                    UtilService.Arredonda(ValorFF111_Doc, 2), 0,
                                                                    UtilService.Arredonda(ValorFF242_Doc, 2), 0,
                                                                    UtilService.Arredonda(ValorFF111_NaoDoc, 2), 0,
                                                                    UtilService.Arredonda(ValorFF242_NaoDoc, 2), 0, 0, "", "", 0, Nothing))
                End If
            Next
        Next
    End Sub

End Class
End Namespace
