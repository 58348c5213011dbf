' Builds the rows behind two monthly payroll comparison reports for one school, setting each
' listed employee's amounts in the requested month against the month before. ImprimirMapa042
' fetches current- and previous-month abono and desconto lines and pairs them per employee by
' label into [previous, current] values. It writes those pairs as ABONOS and DESCONTOS rows, then
' adds two summary rows for listed employees that produced none. ImprimirMapa037 sums a single
' desconto type per employee for both months and returns the two totals with their difference.
' Both methods derive the previous month the same way, fetch through the InovarDal query builder,
' then group the results in memory with DataTable.Select.
Imports InovarDal
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_
Imports TalroZo.Pessoal
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core

Namespace Pessoal
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The result has one ABONOS and one DESCONTOS row per label for each employee with
        ''' non-zero current-month lines, plus a pair of totals rows marked "(VENCIMENTOS ZERO)" for
        ''' remaining employees found by a second query. ListaPKPessoal is changed in place:
        ''' employees that produced detail rows are removed from it, so after the call the caller's
        ''' list holds only the others.
        ''' </summary>
        Public Function ImprimirMapa042(ByVal IDEscola As Int32, ByVal Ano As Int32, ByVal Mes As Int32, ByVal ListaPKPessoal As List(Of Int32)) As DataTable

            Dim Tabela As New DataTable

            Dim MesAnterior As Int32 = 0
            Dim AnoAnterior As Int32 = 0

            ' Rows are later filled positionally by Tabela.Rows.Add, so this column order must
            ' match the argument order there; ValorAbono_MesAnterior and ValorAbono_MesActual
            ' carry the previous and current month values for descontos as well as abonos.
            Tabela.Columns.Add("Numero", GetType(Int32))
            Tabela.Columns.Add("Nome", GetType(String))
            Tabela.Columns.Add("TipoProcessamento", GetType(String))
            Tabela.Columns.Add("TipoAbono_Desconto", GetType(String))
            Tabela.Columns.Add("NomeAbono_Desconto", GetType(String))
            Tabela.Columns.Add("ValorAbono_MesAnterior", GetType(Double))
            Tabela.Columns.Add("ValorAbono_MesActual", GetType(Double))

            Tabela.AcceptChanges()


            ' Mes = 1 gives MesAnterior = 12 and AnoAnterior = Ano - 1; Mes = 7 gives 6 in the
            ' same year. Mes is not range-checked, so Mes = 0 would give MesAnterior = -1 and
            ' match no data.
            Select Case Mes
                Case Is = 1
                    AnoAnterior = Ano - 1
                    MesAnterior = 12

                Case Else
                    AnoAnterior = Ano
                    MesAnterior = Mes - 1

            End Select


            'ABONOS
            Dim DSVencimentosAbono_MA As DataSet = InovarDal.DALPESSOAL.DB.Select(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal,
                                                             InovarDal.DALPESSOAL.Vencimento.NomeColumn.QualifiedName,
                                                             InovarDal.DALPESSOAL.Pessoal.Columns.Numproc,
                                                             InovarDal.DALPESSOAL.Vencimento.Columns.FonteFinanciamento,
                                                             InovarDal.DALPESSOAL.TabelaRubrica.Columns.Designacao,
                                                             InovarDal.DALPESSOAL.VencimentosAbono.Columns.Fk_Abono,
                                                             InovarDal.DALPESSOAL.VencimentosAbono.Columns.Valor,
                                                             InovarDal.DALPESSOAL.Vencimento.Columns.TipoProcessamento
                                                             ).From(InovarDal.DALPESSOAL.Vencimento.Schema) _
                                                             .InnerJoin(InovarDal.DALPESSOAL.VencimentosAbono.Fk_VencimentoColumn, InovarDal.DALPESSOAL.Vencimento.Pk_VencimentoColumn) _
                                                             .InnerJoin(InovarDal.DALPESSOAL.TabelaRubrica.Pk_TabelaRubricaColumn, InovarDal.DALPESSOAL.VencimentosAbono.Fk_AbonoColumn) _
                                                             .InnerJoin(InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, InovarDal.DALPESSOAL.Vencimento.Fk_PessoalColumn) _
                                                             .Where(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                                             .And(InovarDal.DALPESSOAL.Vencimento.Columns.Ano).IsEqualTo(Ano) _
                                                             .And(InovarDal.DALPESSOAL.Vencimento.Columns.Mes).IsEqualTo(Mes) _
                                                             .And(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal).In(ListaPKPessoal) _
                                                             .And(InovarDal.DALPESSOAL.VencimentosAbono.Columns.Valor).IsNotEqualTo(0) _
                                                             .OrderAsc(InovarDal.DALPESSOAL.TabelaRubrica.Columns.TipoAbono) _
                                                             .ExecuteDataSet

            ' Previous-month abonos use the same joins and filters as the query above, but with
            ' AnoAnterior and MesAnterior and without TipoProcessamento, so the processing type
            ' shown always comes from the current month. Both queries drop zero-value lines, so a
            ' rubric paid as zero counts as absent.
            Dim DSVencimentosAbono_MAterior As DataSet = InovarDal.DALPESSOAL.DB.Select(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal,
                                                                   InovarDal.DALPESSOAL.Vencimento.NomeColumn.QualifiedName,
                                                                   InovarDal.DALPESSOAL.Pessoal.Columns.Numproc,
                                                                   InovarDal.DALPESSOAL.Vencimento.Columns.FonteFinanciamento,
                                                                   InovarDal.DALPESSOAL.TabelaRubrica.Columns.Designacao,
                                                                   InovarDal.DALPESSOAL.VencimentosAbono.Columns.Fk_Abono,
                                                                   InovarDal.DALPESSOAL.VencimentosAbono.Columns.Valor
                                                                   ).From(InovarDal.DALPESSOAL.Vencimento.Schema) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.VencimentosAbono.Fk_VencimentoColumn, InovarDal.DALPESSOAL.Vencimento.Pk_VencimentoColumn) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.TabelaRubrica.Pk_TabelaRubricaColumn, InovarDal.DALPESSOAL.VencimentosAbono.Fk_AbonoColumn) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, InovarDal.DALPESSOAL.Vencimento.Fk_PessoalColumn) _
                                                            .Where(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Ano).IsEqualTo(AnoAnterior) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Mes).IsEqualTo(MesAnterior) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal).In(ListaPKPessoal) _
                                                            .And(InovarDal.DALPESSOAL.VencimentosAbono.Columns.Valor).IsNotEqualTo(0) _
                                                            .OrderAsc(InovarDal.DALPESSOAL.TabelaRubrica.Columns.TipoAbono) _
                                                            .ExecuteDataSet


            'DESCONTOS
            Dim DSVencimentosDesconto_MA As DataSet = InovarDal.DALPESSOAL.DB.Select(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal,
                                                                InovarDal.DALPESSOAL.Vencimento.NomeColumn.QualifiedName,
                                                                InovarDal.DALPESSOAL.Pessoal.Columns.Numproc,
                                                                InovarDal.DALPESSOAL.Vencimento.Columns.FonteFinanciamento,
                                                                InovarDal.DALPESSOAL.Desconto.Columns.DescontoX,
                                                                InovarDal.DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto,
                                                                InovarDal.DALPESSOAL.VencimentosDesconto.Columns.Valor,
                                                                InovarDal.DALPESSOAL.Desconto.Columns.TipoDesconto
                                                                ).From(InovarDal.DALPESSOAL.Vencimento.Schema) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn, InovarDal.DALPESSOAL.Vencimento.Pk_VencimentoColumn) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.Desconto.Pk_DescontoColumn, InovarDal.DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, InovarDal.DALPESSOAL.Vencimento.Fk_PessoalColumn) _
                                                            .Where(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Ano).IsEqualTo(Ano) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Mes).IsEqualTo(Mes) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal).In(ListaPKPessoal) _
                                                            .And(InovarDal.DALPESSOAL.VencimentosDesconto.Columns.Valor).IsNotEqualTo(0) _
                                                            .OrderAsc(InovarDal.DALPESSOAL.Desconto.Columns.Ordem) _
                                                            .ExecuteDataSet

            ' Previous-month descontos mirror the current-month query above, which additionally
            ' returns TipoDesconto, used in the loop to decide whether repeated lines are summed.
            ' Rows here are later matched by Fk_Pessoal, FonteFinanciamento and FK_Desconto, or by
            ' NumProc in the zero-salary section.
            Dim DSVencimentosDesconto_MAterior As DataSet = InovarDal.DALPESSOAL.DB.Select(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal,
                                                                   InovarDal.DALPESSOAL.Vencimento.NomeColumn.QualifiedName,
                                                                   InovarDal.DALPESSOAL.Pessoal.Columns.Numproc,
                                                                   InovarDal.DALPESSOAL.Vencimento.Columns.FonteFinanciamento,
                                                                   InovarDal.DALPESSOAL.Desconto.Columns.DescontoX,
                                                                   InovarDal.DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto,
                                                                   InovarDal.DALPESSOAL.VencimentosDesconto.Columns.Valor
                                                                   ).From(InovarDal.DALPESSOAL.Vencimento.Schema) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn, InovarDal.DALPESSOAL.Vencimento.Pk_VencimentoColumn) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.Desconto.Pk_DescontoColumn, InovarDal.DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, InovarDal.DALPESSOAL.Vencimento.Fk_PessoalColumn) _
                                                            .Where(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Ano).IsEqualTo(AnoAnterior) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Mes).IsEqualTo(MesAnterior) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal).In(ListaPKPessoal) _
                                                            .And(InovarDal.DALPESSOAL.VencimentosDesconto.Columns.Valor).IsNotEqualTo(0) _
                                                            .OrderAsc(InovarDal.DALPESSOAL.Desconto.Columns.Ordem) _
                                                            .ExecuteDataSet


            'DICIO PARA CONTROLAR PESSOAL COM VENCIMENTOS ZERO
            Dim ListaPKPessoal_VencimentoZERO As New List(Of Int32)

            ' Employees are processed in list order, and within each employee all abono rows are
            ' written before all desconto rows.
            For index As Integer = 0 To ListaPKPessoal.Count - 1
                ' These three values are set only from current-month abono rows, so an employee
                ' with only desconto lines is written with Numero 0, an empty name and an empty
                ' processing type.
                Dim VBNumProc As Int32 = 0
                Dim VBNome As String = ""
                Dim TipoProcessamento As String = ""

                ' Going by the code, VBAbonosDesconto_MA collects abonos and
                ' VBAbonosDesconto_MAterior collects descontos; in both, each value is a
                ' two-element list where index 0 is the previous month and index 1 the current
                ' month.
                Dim VBAbonosDesconto_MA As New Dictionary(Of String, List(Of Double))
                Dim VBAbonosDesconto_MAterior As New Dictionary(Of String, List(Of Double))


                'ABONOS - MAPA
                Dim FilteredEmployeesPayd = DSVencimentosAbono_MA.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(index) & "")
                For Each PessoalDataRow As DataRow In FilteredEmployeesPayd
                    ' The last non-null processing type among the employee's rows wins; if every
                    ' row is null the column stays empty.
                    If PessoalDataRow.Item("TipoProcessamento") IsNot DBNull.Value Then
                        TipoProcessamento = PessoalDataRow.Item("TipoProcessamento")
                    End If

                    VBNome = PessoalDataRow.Item("Nome")
                    VBNumProc = PessoalDataRow.Item("NumProc")

                    Dim VBTipoAbono As String = PessoalDataRow.Item("Designacao")

                    ' A line whose funding source differs from the value FFService.GetFF_111
                    ' returns for Ano gets a suffix, so one rubric under two funding sources
                    ' becomes two labels, e.g. designation D under source 3 becomes "D (FF 3)".
                    If CInt(PessoalDataRow.Item("FonteFinanciamento")) <> FFService.GetFF_111(Ano, "") Then
                        VBTipoAbono = VBTipoAbono & " (FF " & CStr(PessoalDataRow.Item("FonteFinanciamento")) & ")"
                    End If


                    ' Only the first row for a label is used; a later row with the same label is
                    ' ignored, so its current value is not added to the first.
                    If Not VBAbonosDesconto_MA.ContainsKey(VBTipoAbono) Then
                        Dim ListaIntervals As New List(Of Double)
                        ListaIntervals.Add(0)
                        ListaIntervals.Add(PessoalDataRow.Item("Valor"))

                        ' The previous value is matched on employee, funding source and FK_Abono,
                        ' not on the label text. If several previous rows match, the last one
                        ' overwrites index 0; with none it stays 0. Example: current 150 and a
                        ' previous line of 100 give [100, 150].
                        Dim DataRow() As DataRow = DSVencimentosAbono_MAterior.Tables(0).Select("Fk_Pessoal = " & ListaPKPessoal(index) & " AND FonteFinanciamento = " & CInt(PessoalDataRow.Item("FonteFinanciamento")) & " AND FK_Abono = " & CInt(PessoalDataRow.Item("FK_Abono")) & "")
                        For Each DRVencimentosAbono_MAterior As DataRow In DataRow
                            ListaIntervals(0) = DRVencimentosAbono_MAterior.Item("Valor")
                        Next

                        VBAbonosDesconto_MA.Add(VBTipoAbono, ListaIntervals)
                    End If

                Next

                'ABONOS - MAPA ANTERIOR
                ' There is no Payed Abono for this employee for the actual month and year since it's zero, but has for the previous month and year
                If VBAbonosDesconto_MA.Count <> 0 Then
                    Dim FilteredEmployeesPayd_MAterior = DSVencimentosAbono_MAterior.Tables(0).Select("Fk_Pessoal = " & ListaPKPessoal(index) & "")
                    For Each PessoalDataRow As DataRow In FilteredEmployeesPayd_MAterior
                        Dim VBTipoAbono As String = PessoalDataRow.Item("Designacao")

                        ' The suffix test uses Ano here as well, so previous-month labels follow
                        ' the same rule as current ones and a label already built from the current
                        ' month is found and skipped.
                        If CInt(PessoalDataRow.Item("FonteFinanciamento")) <> FFService.GetFF_111(Ano, "") Then
                            VBTipoAbono = VBTipoAbono & " (FF " & CStr(PessoalDataRow.Item("FonteFinanciamento")) & ")"
                        End If

                        If Not VBAbonosDesconto_MA.ContainsKey(VBTipoAbono) Then
                            Dim ListaIntervals As New List(Of Double)
                            ListaIntervals.Add(PessoalDataRow.Item("Valor"))
                            ListaIntervals.Add(0)

                            VBAbonosDesconto_MA.Add(VBTipoAbono, ListaIntervals)
                        End If
                    Next
                End If


                'DESCONTOS - MAPA
                Dim FilteredEmployeesPayd_Desconto = DSVencimentosDesconto_MA.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(index) & "")
                For Each DRVencimentosDesconto_MA As DataRow In FilteredEmployeesPayd_Desconto
                    ' Try reads with a default, so a missing or null Desconto yields an empty
                    ' label and a missing funding source compares as 0.
                    Dim VBTipoDesconto As String = DRVencimentosDesconto_MA.Try("Desconto", "")

                    If DRVencimentosDesconto_MA.Try("FonteFinanciamento", 0) <> FFService.GetFF_111(Ano, "") Then
                        VBTipoDesconto = VBTipoDesconto & " (FF " & DRVencimentosDesconto_MA.Try("FonteFinanciamento", "") & ")"
                    End If

                    Dim Valor As Double = 0
                    ' For TipoDesconto 9, 90 or 7 the current value is the sum of every
                    ' current-month line with the same employee, funding source and FK_Desconto,
                    ' this row included; other types take only the row's own value. Example: two
                    ' type-9 lines of 40 and 60 give 100, and the second row then finds the label
                    ' present and is skipped, so the sum is not counted twice.
                    If {9, 90, 7}.Contains(DRVencimentosDesconto_MA.Try("TipoDesconto", 0)) Then 'AdiantamentoVencimentoBase, AtrasosVencimento, CorrecoesVencimento

                        Dim DataRow() As DataRow = DSVencimentosDesconto_MA.Tables(0).Select("Fk_Pessoal = " & ListaPKPessoal(index) & " AND FonteFinanciamento = " & DRVencimentosDesconto_MA.Try("FonteFinanciamento", 0) & " AND FK_Desconto = " & DRVencimentosDesconto_MA.Try("FK_Desconto", 0) & "")
                        For Each DR As DataRow In DataRow
                            Valor += DR.Try(Of Double)("Valor", 0)
                        Next

                    Else
                        Valor = DRVencimentosDesconto_MA.Try(Of Double)("Valor", 0)

                    End If


                    ' A new label starts as [0, current value rounded to 2 places]. Unlike abonos,
                    ' every matching previous-month line is added into index 0, so previous lines
                    ' of 30 and 20 give 50; that sum is not rounded.
                    If Not VBAbonosDesconto_MAterior.ContainsKey(VBTipoDesconto) Then
                        Dim ListaIntervals As New List(Of Double)
                        ListaIntervals.Add(0)
                        ListaIntervals.Add(UtilService.Arredonda(Valor, 2))

                        Dim DataRowVencimentosDesconto() As DataRow = DSVencimentosDesconto_MAterior.Tables(0).Select("Fk_Pessoal = " & ListaPKPessoal(index) & " AND FonteFinanciamento = " & DRVencimentosDesconto_MA.Try("FonteFinanciamento", 0) & " AND FK_Desconto = " & DRVencimentosDesconto_MA.Try("FK_Desconto", 0) & "")
                        For Each DR As DataRow In DataRowVencimentosDesconto
                            ListaIntervals.Item(0) += DR.Try(Of Double)("Valor", 0)
                        Next

                        VBAbonosDesconto_MAterior.Add(VBTipoDesconto, ListaIntervals)
                    End If
                Next


                'DESCONTOS - MAPA ANTERIOR
                ' There is no Payed Desconto for this employee for the actual month and year since it's zero, but has for the previous month and year
                If VBAbonosDesconto_MAterior.Count <> 0 Then
                    Dim FilteredEmployeesPayd_Desconto_MAterior = DSVencimentosDesconto_MAterior.Tables(0).Select("Fk_Pessoal = " & ListaPKPessoal(index) & "")
                    For Each DRVencimentosDesconto_MAterior As DataRow In FilteredEmployeesPayd_Desconto_MAterior
                        Dim VBTipoDesconto As String = DRVencimentosDesconto_MAterior.Item("Desconto")

                        If CInt(DRVencimentosDesconto_MAterior.Item("FonteFinanciamento")) <> FFService.GetFF_111(Ano, "") Then
                            VBTipoDesconto = VBTipoDesconto & " (FF " & CStr(DRVencimentosDesconto_MAterior.Item("FonteFinanciamento")) & ")"
                        End If

                        If Not VBAbonosDesconto_MAterior.ContainsKey(VBTipoDesconto) Then
                            Dim ListaIntervals As New List(Of Double)
                            ListaIntervals.Add(DRVencimentosDesconto_MAterior.Try(Of Double)("Valor", 0))
                            ListaIntervals.Add(0)

                            VBAbonosDesconto_MAterior.Add(VBTipoDesconto, ListaIntervals)
                        End If
                    Next
                End If


                'QUANDO NÃO TEM NADA NO FIM, FICA EM BRANCO...VER RELATÓRIO...NÚMERO 81
                If VBAbonosDesconto_MA.Count = 0 And VBAbonosDesconto_MAterior.Count <> 0 Then
                    VBAbonosDesconto_MA.Add("", (New Double(1) {}).ToList)
                End If
                If VBAbonosDesconto_MA.Count <> 0 And VBAbonosDesconto_MAterior.Count = 0 Then
                    VBAbonosDesconto_MAterior.Add("", (New Double(1) {}).ToList)
                End If


                'ABONOS (Mes Anterior e Actual [Com e Sem Ajudas de Custo e/ou Suplementos])
                For Each AbonoDesconto As String In VBAbonosDesconto_MA.Keys
                    ' The arguments follow the column order: NumProc, name, processing type,
                    ' section, label, previous value, current value.
                    Tabela.Rows.Add(VBNumProc, VBNome, TipoProcessamento, "ABONOS", AbonoDesconto, VBAbonosDesconto_MA(AbonoDesconto)(0), VBAbonosDesconto_MA(AbonoDesconto)(1))
                Next


                'DESCONTOS (Mes Anterior e Actual [Com e Sem Pagamento em Excesso e Reposição])
                For Each AbonoDesconto As String In VBAbonosDesconto_MAterior.Keys
                    Tabela.Rows.Add(VBNumProc, VBNome, TipoProcessamento, "DESCONTOS", AbonoDesconto, VBAbonosDesconto_MAterior(AbonoDesconto)(0), VBAbonosDesconto_MAterior(AbonoDesconto)(1))
                Next

                'LISTAR PK DOS FUNCIONÁRIOS COM VENCIMENTOS ZERO
                If VBAbonosDesconto_MA.Count <> 0 And VBAbonosDesconto_MAterior.Count <> 0 Then
                    ListaPKPessoal_VencimentoZERO.Add(ListaPKPessoal(index))
                End If

            Next

            ' REMOVER DA LISTA PRINCIPAL OS IDS DOS FUNCIONÁRIOS COM VENCIMENTO ZERO...NO FIM ESTÃO TODOS JUNTOS
            ListaPKPessoal.RemoveAll(Function(pk) ListaPKPessoal_VencimentoZERO.Any(Function(pk1) pk = pk1))

            'FUNCIONÁRIOS COM VENCIMENTO ZERO...Não tem Abonos, Descontos e Reposição de Descontos
            If ListaPKPessoal.Count <> 0 Then

                Dim UTIL As New UtilService

                ' Selects the current-month Vencimento of the remaining employees whose total
                ' abonos, total descontos or net total is zero. School, year and month are written
                ' into the SQL text as integers, and the ids are written as the IN list built by
                ' UtilService.BuildIN. Remaining employees matching none of the zero conditions
                ' get no rows at all.
                Dim SQL As String = "SELECT " & InovarDal.DALPESSOAL.Pessoal.NumprocColumn.QualifiedName & ", " & InovarDal.DALPESSOAL.Pessoal.NomeColumn.QualifiedName & ", " & InovarDal.DALPESSOAL.Vencimento.TipoProcessamentoColumn.QualifiedName & ", "
                SQL = SQL & InovarDal.DALPESSOAL.Vencimento.TotalAbonosColumn.QualifiedName & ", " & InovarDal.DALPESSOAL.Vencimento.TotalDescontosColumn.QualifiedName & ", " & InovarDal.DALPESSOAL.Vencimento.TotalReceberColumn.QualifiedName & "  "
                SQL = SQL & "FROM " & InovarDal.DALPESSOAL.Tables.Vencimento & " INNER JOIN "
                SQL = SQL & InovarDal.DALPESSOAL.Tables.Pessoal & " ON " & InovarDal.DALPESSOAL.Tables.Vencimento & "." & InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = " & InovarDal.DALPESSOAL.Tables.Pessoal & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " "
                SQL = SQL & "WHERE (" & InovarDal.DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = " & IDEscola & ") AND (" & InovarDal.DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = " & Ano & ") AND (" & InovarDal.DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = " & Mes & ") "
                SQL = SQL & "AND ((" & InovarDal.DALPESSOAL.Vencimento.TotalAbonosColumn.QualifiedName & " = 0) OR (" & InovarDal.DALPESSOAL.Vencimento.TotalDescontosColumn.QualifiedName & " = 0) OR (" & InovarDal.DALPESSOAL.Vencimento.TotalReceberColumn.QualifiedName & " = 0))  "
                SQL = SQL & "AND (" & InovarDal.DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaPKPessoal, "") & ") "

                Dim DS As New DataSet
                ' The query result is placed in a fresh DataSet, so DS.Tables(0) below is that
                ' table.
                DS.Tables.Add(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal.Q(SQL _
                    , Parameter(Of Int32)("IDEscola", IDEscola) _
                    , Parameter(Of Int32)("Mes", Mes) _
                    , Parameter(Of Int32)("Ano", Ano)))

                ' A separate pair of rows is added for each returned salary record, so an employee
                ' with more than one matching record appears more than once.
                For Each DTFuncionario As DataRow In DS.Tables(0).Rows
                    Dim VBNumProc As Int32 = DTFuncionario.Try("Numproc", 0)

                    Dim VBTotalAbonos As Double = 0
                    Dim VBTotalDescontos As Double = 0

                    ' Previous-month lines are matched here by NumProc rather than Fk_Pessoal.
                    ' Those datasets contain only non-zero lines for the listed employees, so an
                    ' employee with no previous lines totals 0.
                    Dim FilteredEmployeesPayd = DSVencimentosAbono_MAterior.Tables(0).Select("NumProc = " & VBNumProc & "")
                    For Each PessoalDataRow As DataRow In FilteredEmployeesPayd
                        VBTotalAbonos += PessoalDataRow.Try(Of Double)("Valor", 0)
                    Next

                    'Add TotalDescontos
                    Dim FilteredEmployeesPayd_Desconto = DSVencimentosDesconto_MAterior.Tables(0).Select("NumProc = " & VBNumProc & "")
                    For Each DRVencimentosDesconto_MAterior As DataRow In FilteredEmployeesPayd_Desconto
                        VBTotalDescontos += DRVencimentosDesconto_MAterior.Try(Of Double)("Valor", 0)
                    Next

                    'ABONOS (Mes Anterior e Actual [Com e Sem Ajudas de Custo e/ou Suplementos])
                    Tabela.Rows.Add(VBNumProc, DTFuncionario.Try("Nome", ""), "(VENCIMENTOS ZERO)", "ABONOS", "", UTIL.Arredonda(VBTotalAbonos, 2), DTFuncionario.Try(Of Double)("TotalAbonos", 0))

                    'DESCONTOS (Mes Anterior e Actual [Com e Sem Pagamento em Excesso e Reposição])
                    Tabela.Rows.Add(VBNumProc, DTFuncionario.Try("Nome", ""), "(VENCIMENTOS ZERO)", "DESCONTOS", "", UTIL.Arredonda(VBTotalDescontos, 2), DTFuncionario.Try(Of Double)("TotalDescontos", 0))

                Next
            End If


            Return Tabela

        End Function

        ''' <summary>
        ''' Returns one row per employee with a current-month line of desconto type 4, holding the
        ''' previous and current totals of that type and their difference. Unlike ImprimirMapa042,
        ''' zero-valued lines are not filtered out and ListaPKPessoal is left unchanged.
        ''' </summary>
        Public Function ImprimirMapa037(ByVal IDEscola As Int32, ByVal Ano As Int32, ByVal Mes As Int32, ByVal ListaPKPessoal As List(Of Int32)) As DataTable

            Dim Tabela As New DataTable

            Dim MesAnterior As Int32 = 0
            Dim AnoAnterior As Int32 = 0


            ' Rows are added positionally, so this order must match the Rows.Add call below.
            Tabela.Columns.Add("Nome", GetType(String))
            Tabela.Columns.Add("MesAnterior_Total", GetType(Double))
            Tabela.Columns.Add("MesActual_Total", GetType(Double))
            Tabela.Columns.Add("Diferenca", GetType(Double))

            Tabela.AcceptChanges()


            ' Same previous-month rule as ImprimirMapa042: January maps to December of Ano - 1,
            ' and any other month to Mes - 1 in the same year.
            Select Case Mes
                Case Is = 1
                    AnoAnterior = Ano - 1
                    MesAnterior = 12

                Case Else
                    AnoAnterior = Ano
                    MesAnterior = Mes - 1

            End Select


            'PESSOAL
            Dim DSVencimentosDesconto As DataSet = InovarDal.DALPESSOAL.DB.Select(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal,
                                                                   InovarDal.DALPESSOAL.Vencimento.NomeColumn.QualifiedName,
                                                                   InovarDal.DALPESSOAL.Pessoal.Columns.Numproc,
                                                                   InovarDal.DALPESSOAL.Vencimento.Columns.FonteFinanciamento,
                                                                   InovarDal.DALPESSOAL.Desconto.Columns.DescontoX,
                                                                   InovarDal.DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto,
                                                                   InovarDal.DALPESSOAL.VencimentosDesconto.Columns.Valor
                                                                   ).From(InovarDal.DALPESSOAL.Vencimento.Schema) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn, InovarDal.DALPESSOAL.Vencimento.Pk_VencimentoColumn) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.Desconto.Pk_DescontoColumn, InovarDal.DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, InovarDal.DALPESSOAL.Vencimento.Fk_PessoalColumn) _
                                                            .Where(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Ano).IsEqualTo(Ano) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Mes).IsEqualTo(Mes) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal).In(ListaPKPessoal) _
                                                            .And(InovarDal.DALPESSOAL.Desconto.Columns.TipoDesconto).IsEqualTo(4) _
                                                            .OrderAsc(InovarDal.DALPESSOAL.Desconto.Columns.Ordem) _
                                                            .ExecuteDataSet

            ' This is the previous-month counterpart of the query above; both keep only
            ' TipoDesconto 4 and keep zero values, which add nothing to the sums.
            Dim DSVencimentosDesconto_MAterior As DataSet = InovarDal.DALPESSOAL.DB.Select(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal,
                                                                   InovarDal.DALPESSOAL.Vencimento.NomeColumn.QualifiedName,
                                                                   InovarDal.DALPESSOAL.Pessoal.Columns.Numproc,
                                                                   InovarDal.DALPESSOAL.Vencimento.Columns.FonteFinanciamento,
                                                                   InovarDal.DALPESSOAL.Desconto.Columns.DescontoX,
                                                                   InovarDal.DALPESSOAL.VencimentosDesconto.Columns.Fk_Desconto,
                                                                   InovarDal.DALPESSOAL.VencimentosDesconto.Columns.Valor
                                                                   ).From(InovarDal.DALPESSOAL.Vencimento.Schema) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn, InovarDal.DALPESSOAL.Vencimento.Pk_VencimentoColumn) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.Desconto.Pk_DescontoColumn, InovarDal.DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn) _
                                                            .InnerJoin(InovarDal.DALPESSOAL.Pessoal.Pk_PessoalColumn, InovarDal.DALPESSOAL.Vencimento.Fk_PessoalColumn) _
                                                            .Where(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Ano).IsEqualTo(AnoAnterior) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Mes).IsEqualTo(MesAnterior) _
                                                            .And(InovarDal.DALPESSOAL.Vencimento.Columns.Fk_Pessoal).In(ListaPKPessoal) _
                                                            .And(InovarDal.DALPESSOAL.Desconto.Columns.TipoDesconto).IsEqualTo(4) _
                                                            .OrderAsc(InovarDal.DALPESSOAL.Desconto.Columns.Ordem) _
                                                            .ExecuteDataSet

            For index As Integer = 0 To ListaPKPessoal.Count - 1
                Dim VBNome As String = ""
                Dim TMA As Double = 0
                Dim TM As Double = 0
                Dim Diferenca As Double = 0

                ' All of the employee's type-4 lines are summed, whatever their funding source or
                ' FK_Desconto.
                Dim FilteredEmployeesPayd_MA = DSVencimentosDesconto.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(index) & "")
                For Each PessoalDataRow As DataRow In FilteredEmployeesPayd_MA
                    ' The name is taken only from current-month rows, which is what later decides
                    ' whether the employee is listed.
                    VBNome = PessoalDataRow.Item("Nome")
                    TM += CDbl(PessoalDataRow.Item("Valor"))
                Next

                Dim FilteredEmployeesPayd_MAterior = DSVencimentosDesconto_MAterior.Tables(0).Select("FK_Pessoal = " & ListaPKPessoal(index) & "")
                For Each PessoalDataRow As DataRow In FilteredEmployeesPayd_MAterior
                    TMA += CDbl(PessoalDataRow.Item("Valor"))
                Next

                ' The difference is previous minus current, rounded to 2 places, while the two
                ' totals are stored unrounded. Example: TMA 120.50 and TM 100.25 give 20.25; a
                ' rise from 80 to 95 gives -15.
                Diferenca = UtilService.Arredonda((TMA - TM), 2)


                ' An employee with no current-month type-4 line keeps VBNome empty and is omitted,
                ' even if they had such a line in the previous month. A blank or whitespace-only
                ' name is omitted too.
                If Trim(VBNome) <> "" Then
                    Tabela.Rows.Add(VBNome, TMA, TM, Diferenca)
                End If

            Next


            Return Tabela

        End Function

    End Class
End Namespace
