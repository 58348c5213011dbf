' Builds the DataTables behind two printed school documents: a certificate listing, per
' discipline, a student's completed and total modules with the final grade also written out in
' words, and the attendance map where absence times and hours are totalled per student. The
' certificate walks the disciplines DataSet, asks the enrolment and module services for each
' discipline's module data and adds one formatted row per discipline. The map's yearly overload
' calls ImprimirRelacaoHorasDisciplinaModuloAlunos once per month from September to August. It
' stacks the results in an intermediate table, then pivots them into one row per process number.
' The date-range overload makes a single call for the given period and keeps only total hours and
' the process number.
Imports System.Data.OleDb

Imports MilaLia.Core
Imports MilaLia.Core.Services
Imports MilaLia.Core.Extensions.Data

Imports BriteRix.DAL.DTOs
Imports BriteRix.DALDTOs
Imports BriteRix.DALTuples

Imports BriteRix.Enumeracoes
Imports BriteRix.Exceptions

Namespace DAL

    Partial Public Class ImpressoesService
#Region "Atributos"

#End Region

#Region "Certidao de Habilitacoes"

        ''' <summary>
        ''' Returns one row per discipline whose enrolment line is not annulled, in the order of
        ''' DSDisciplinas.Tables(0). LTurma limits which classes' modules count towards the total.
        ''' OrdemNaturalModulos is passed straight to the enrolment service.
        ''' </summary>
        Public Function ImprimirCertidaoHabilitacoes(ByVal LTurma As List(Of Integer), ByVal IDAluno As Integer, ByVal DSDisciplinas As DataSet, ByVal OrdemNaturalModulos As Boolean) As DataTable
            Dim TableImpressao As New DataTable
            Dim ServicoModulos As New ModuloService

            TableImpressao.Columns.Add("Disciplina", GetType(String))
            TableImpressao.Columns.Add("Concluídos", GetType(String))
            TableImpressao.Columns.Add("Num Total de", GetType(String))
            TableImpressao.Columns.Add("Classificação Final", GetType(String))
            ' Boolean flag the report can use to mark disciplines whose concluded count differs
            ' from the total.
            TableImpressao.Columns.Add("FaltamModulos", GetType(Boolean))
            TableImpressao.AcceptChanges()

            Dim NumeroModulosConcluidos As Integer
            Dim NumeroTotalModulos As Integer

            Dim ClassificacaoFinal As Double

            Dim LModulosMatriculas As List(Of DTOMatriculaDeAlunoEmModulo)

            'Antes de tudo remove a Educação Moral e Religiosa Católica que foi inserida a posteriori
            For Each DRDisciplina As DataRow In DSDisciplinas.Tables(0).Select("PK_Disciplina = 323")
                DRDisciplina.Delete()
            Next

            ' Delete only marks the rows. AcceptChanges physically removes them, so the loop below
            ' never reads fields of a Deleted row, which would throw.
            DSDisciplinas.AcceptChanges()

            'Para cada disciplina
            Dim LinhaMatriculaAtual As LinhaMatricula

            For Each DRDisciplina As DataRow In DSDisciplinas.Tables(0).Rows
                'Obtêm Módulos concluídos nesta Disciplina e Classificação Final
                LinhaMatriculaAtual = New LinhaMatricula(DRDisciplina("PK_LinhaMatricula"))

                ' Annulled enrolment lines produce no row at all, rather than a row with zeros.
                If (LinhaMatriculaAtual.Fk_SituacaoMatricula <> SituacaoMatricula.Anulada) Then

                    LModulosMatriculas = ServicoMatricula.DaModulosMatriculaDisciplinaDosAnosTurmas(DataRows.Try(Of Integer)(DRDisciplina, "PK_LinhaMatricula", 0), DataRows.Try(Of Integer)(DRDisciplina, "PK_OfertaCurricular", 0), IDAluno, DataRows.Try(Of Integer)(DRDisciplina, "PK_Disciplina", 0), OrdemNaturalModulos)
                    NumeroModulosConcluidos = 0
                    NumeroTotalModulos = 0

                    ClassificacaoFinal = DRDisciplina("ClassificacaoFinal")

                    'Conta Módulos Concluídos
                    Dim NQuantidadeModulosDisciplinaEmAberto As Integer = LModulosMatriculas.Where(Function(M) M.EstaPorCompletar()).Count()
                    ' Open modules are subtracted from the finished count, and further down from
                    ' the total as well. For example, 8 enrolments with 2 still open give 6 − 2 =
                    ' 4 concluded; a three-year list of 10 modules then gives a total of 10 − 2 =
                    ' 8.
                    NumeroModulosConcluidos = LModulosMatriculas.Where(Function(M) Not M.EstaPorCompletar()).Count() - NQuantidadeModulosDisciplinaEmAberto

                    ' The subtraction can go negative when open modules outnumber finished ones,
                    ' e.g. 1 finished and 3 open gives −2, so the count is clamped to 0.
                    If (NumeroModulosConcluidos < 0) Then

                        NumeroModulosConcluidos = 0

                    End If

                    'Total de Módulos
                    NumeroTotalModulos = ServicoModulos.DaListaModulos3AnosCursoPelaDisciplina(LTurma, DataRows.Try(Of Integer)(DRDisciplina, "PK_Disciplina", 0), DataRows.Try(Of Integer)(DRDisciplina, "PK_OfertaCurricular", 0)).Count() - NQuantidadeModulosDisciplinaEmAberto

                    'Converte as Classificações para POR EXTENSO
                    Dim CFinalP As String = ""

                    ' The Double is turned into text with the current culture before splitting.
                    ' Under a comma decimal separator, 14,5 splits into "14" and "5", while a
                    ' whole grade such as 15 yields a single element.
                    Dim ListaSplitMedia As String() = Split(ClassificacaoFinal, ",")

                    If UBound(ListaSplitMedia) = 1 Then 'Foi série com 2 médias Anuais /Semestrais
                        ' For 14,5 this produces " 14,5 (", the words for 14, " vírgula ", the
                        ' words for 5, and ")". Each side of the comma is written separately.
                        CFinalP = " " & ClassificacaoFinal & " (" & ServicoUtil.PorExtenso2(ListaSplitMedia(0)) & " vírgula " & ServicoUtil.PorExtenso2(ListaSplitMedia(1)) & ")"
                    Else
                        CFinalP = " " & ClassificacaoFinal & " (" & ServicoUtil.PorExtenso2(ClassificacaoFinal) & ")"
                    End If

                    ' True whenever the two counts differ, including when the concluded count is
                    ' larger than the total.
                    Dim FaltamModulos As Boolean = Not (NumeroModulosConcluidos = NumeroTotalModulos)

                    ' A final grade of exactly 0 prints "--" instead of the number and its words.
                    ' The counts are always printed with their words in brackets, e.g. "4 (" +
                    ' words for 4 + ")".
                    TableImpressao.Rows.Add(DataRows.Try(Of String)(DRDisciplina, "NomeExtenso", ""),
                                            NumeroModulosConcluidos & " (" & ServicoUtil.PorExtenso2(NumeroModulosConcluidos) & ")",
                                            NumeroTotalModulos & " (" & ServicoUtil.PorExtenso2(NumeroTotalModulos) & ")",
                                            IIf(ClassificacaoFinal = 0, "--", CFinalP),
                                            FaltamModulos)

                    ' Marks each added row as Unchanged right away, so the returned table carries
                    ' no pending row states.
                    TableImpressao.AcceptChanges()

                End If

            Next

            Return TableImpressao
        End Function
#End Region

#Region "Mapa 26"
        ''' <summary>
        ''' Obtem a Tabela com Dados para Impresso Mapa de Registo de Faltas, Modelo 026
        ''' </summary>
        ''' <param name="IDTurma">Turma</param>
        ''' <returns>DataTable com Dados</returns>
        Public Function ImprimirMapa026(ByVal IDTurma As Integer,
                                        ByVal ValorFormulaParaMinutosTempoLectivo As Dictionary(Of Integer, Double),
                                        ByVal ContaFaltasRecuperacao As Boolean) As DataTable
            ' ITotalDisciplinas only sizes the curricular-offer value list that goes with the
            ' discipline names.
            Dim TableImpressao As New DataTable
            Dim ITotalDisciplinas As Integer = 0

            ITotalDisciplinas = ServicoMatricula.DaNumeroTotalDisciplinasTurma(IDTurma)

            'Lista de Valores para as Disciplinas
            Dim LValores As List(Of String) = ServicoMatricula.DaListaValoresOfertaCurricular(IDTurma, ITotalDisciplinas)

            Dim LDisciplinas As List(Of String) = ServicoMatricula.DaListaDisciplinasPautaTurma(IDTurma, False)

            ' The loop runs from Count to 15 inclusive, so a shorter list always ends with exactly
            ' 16 entries. For example, 10 disciplines gain "0# " at positions 10 to 15; lists of
            ' 15 or more are left as they are.
            If LDisciplinas.Count < 15 Then
                For I As Integer = LDisciplinas.Count To 15
                    LDisciplinas.Add("0# ")
                Next
            End If


            TableImpressao.Columns.Add("Aluno", GetType(String))
            ' Each Tn/Hn pair holds one month, in the order of ListaMeses below: T1/H1 is
            ' September and T12/H12 is August.
            TableImpressao.Columns.Add("T1", GetType(Double))
            TableImpressao.Columns.Add("H1", GetType(Double))
            TableImpressao.Columns.Add("T2", GetType(Double))
            TableImpressao.Columns.Add("H2", GetType(Double))
            TableImpressao.Columns.Add("T3", GetType(Double))
            TableImpressao.Columns.Add("H3", GetType(Double))
            TableImpressao.Columns.Add("T4", GetType(Double))
            TableImpressao.Columns.Add("H4", GetType(Double))
            TableImpressao.Columns.Add("T5", GetType(Double))
            TableImpressao.Columns.Add("H5", GetType(Double))
            TableImpressao.Columns.Add("T6", GetType(Double))
            TableImpressao.Columns.Add("H6", GetType(Double))
            TableImpressao.Columns.Add("T7", GetType(Double))
            TableImpressao.Columns.Add("H7", GetType(Double))
            TableImpressao.Columns.Add("T8", GetType(Double))
            TableImpressao.Columns.Add("H8", GetType(Double))
            TableImpressao.Columns.Add("T9", GetType(Double))
            TableImpressao.Columns.Add("H9", GetType(Double))
            TableImpressao.Columns.Add("T10", GetType(Double))
            TableImpressao.Columns.Add("H10", GetType(Double))
            TableImpressao.Columns.Add("T11", GetType(Double))
            TableImpressao.Columns.Add("H11", GetType(Double))
            TableImpressao.Columns.Add("T12", GetType(Double))
            TableImpressao.Columns.Add("H12", GetType(Double))

            ' Recovered absences sit outside the monthly pairs; they are filled only when
            ' ContaFaltasRecuperacao is True and are zero otherwise.
            TableImpressao.Columns.Add("TRecuperados", GetType(Double))
            TableImpressao.Columns.Add("HRecuperados", GetType(Double))

            TableImpressao.Columns.Add("TTotal", GetType(Double))
            TableImpressao.Columns.Add("HTotal", GetType(Double))


            TableImpressao.Columns.Add("NumeroProcesso", GetType(Integer))

            TableImpressao.AcceptChanges()


            ' This school-year order, September first, fixes both the calendar year of each month
            ' and the position of its totals in ListaTotais. Reordering it moves data between
            ' columns.
            Dim ListaMeses As New List(Of Integer)
            ListaMeses.Add(9)
            ListaMeses.Add(10)
            ListaMeses.Add(11)
            ListaMeses.Add(12)
            ListaMeses.Add(1)
            ListaMeses.Add(2)
            ListaMeses.Add(3)
            ListaMeses.Add(4)
            ListaMeses.Add(5)
            ListaMeses.Add(6)
            ListaMeses.Add(7)
            ListaMeses.Add(8)

            ' Intermediate table with one row per row returned by the relation method for each
            ' month. The same process number therefore appears up to twelve times or more.
            Dim TableImpressao2 As New DataTable

            TableImpressao2.Columns.Add("NProcesso", GetType(Integer))
            TableImpressao2.Columns.Add("Aluno", GetType(String))
            TableImpressao2.Columns.Add("Mes", GetType(Integer))
            TableImpressao2.Columns.Add("TotalT", GetType(Double))
            TableImpressao2.Columns.Add("TotalH", GetType(Double))
            TableImpressao2.Columns.Add("IDMatricula", GetType(Integer))

            TableImpressao2.AcceptChanges()

            Dim TurmaSelecionada As New Turma(IDTurma)
            Dim AnoTurma As Integer

            AnoTurma = TurmaSelecionada.AnoLectivo

            Dim ValorHora As Double = 0

            ' Minutes per teaching time come from the dictionary for the class's school year.
            ' Without an entry, the fallback is chosen by the year threshold on the next line. The
            ' value is used only to convert recovered absences into hours.
            If ValorFormulaParaMinutosTempoLectivo.ContainsKey(TurmaSelecionada.AnoLectivo) Then

                ValorHora = ValorFormulaParaMinutosTempoLectivo(TurmaSelecionada.AnoLectivo)

            Else
                ValorHora = If(TurmaSelecionada.AnoLectivo >= 2012, 50, 45)
            End If

            For I As Integer = 0 To ListaMeses.Count - 1

                Dim MesImpressao As Integer = 0
                Dim TotalT As Integer = 0
                Dim TotalH As Integer = 0
                Dim TotalM As Integer = 0
                Dim TotalS As Double = 0
                Dim DataInicio As DateTime
                Dim DataFim As DateTime

                'Determinar Datas Inicio e Fim
                Select Case ListaMeses(I)

                    ' For a class whose AnoLectivo is Y, September to December fall in Y and
                    ' January to August in Y + 1.
                    Case 9, 10, 11, 12

                        MesImpressao = AnoTurma

                    Case Else

                        MesImpressao = AnoTurma + 1

                End Select

                ' Builds a "01-MM-YYYY" text. Months 1 to 8 get a leading zero, e.g. March becomes
                ' "01-03-" followed by Y + 1.
                DataInicio = UtilService.CDateMinha("01-" & CStr(IIf(ListaMeses(I) < 9, "0", "")) & ListaMeses(I) & "-" & MesImpressao)
                ' Adding one month and subtracting one day gives the month's last day, e.g. the
                ' 1st of February becomes the 28th or 29th as the year requires.
                DataFim = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, DataInicio))

                Dim TableImpressao1 As New DataTable

                ' Each month is queried separately over its own start and end dates, so the
                ' per-month totals come straight from the relation method.
                TableImpressao1 = ImprimirRelacaoHorasDisciplinaModuloAlunos(IDTurma, DataInicio, DataFim, LDisciplinas, LValores, ValorFormulaParaMinutosTempoLectivo, False)

                For Each DRProcesso As DataRow In TableImpressao1.Rows

                    TableImpressao2.Rows.Add(DRProcesso("NProcesso"),
                                             DRProcesso("Nome"),
                                             ListaMeses(I),
                                             DRProcesso("TotalT"),
                                             DRProcesso("TotalH"),
                                             DRProcesso("IDMatricula"))

                Next

                TableImpressao2.AcceptChanges()

            Next

            'Coloca tudo numa unica linha!

            Dim NumMatriculas As New List(Of Integer)

            ' NumMatriculas records process numbers already emitted. Only the first row seen for
            ' each NProcesso produces an output row, and its Aluno and IDMatricula are the ones
            ' used.
            For Each DRLinha As DataRow In TableImpressao2.Rows

                If Not NumMatriculas.Contains(DRLinha("NProcesso")) Then

                    Dim ListaTotais As New List(Of Double)
                    Dim TotalT As Double = 0
                    Dim TotalH As Double = 0

                    For I As Integer = 0 To ListaMeses.Count - 1

                        'Total em T e Total em H
                        Dim Total1 As Double = 0
                        Dim Total2 As Double = 0

                        ' Sums every row of this student for this month. A student with several
                        ' rows in one month is added together, and a month with no rows
                        ' contributes 0 to both T and H.
                        For Each DRSObtidas As DataRow In TableImpressao2.Select("NProcesso = " & CInt(DRLinha("NProcesso")) & " AND Mes = " & ListaMeses(I) & "")

                            Total1 += CDbl(DRSObtidas("TotalT"))
                            Total2 += CDbl(DRSObtidas("TotalH"))

                        Next

                        ' T then H per month yields 24 entries, indices 0 to 23, in ListaMeses
                        ' order. The recovery pair added below takes indices 24 and 25.
                        ListaTotais.Add(Total1)
                        ListaTotais.Add(Total2)

                        TotalT += Total1
                        TotalH += Total2
                    Next

                    'Total de Faltas a Recuperar
                    Dim TotalTRecuperar As Double = 0
                    Dim TotalHRecuperar As Double = 0

                    If ContaFaltasRecuperacao Then

                        ' Recovered times are the sum of the unjustified and justified recovery
                        ' counts for the enrolment. Hours are that count times ValorHora, rounded
                        ' to 2 decimals, e.g. 3 × 50 = 150.
                        TotalTRecuperar = ServicoEstatutoAluno.DaTotalFaltasRecuperaInjustificadas(DRLinha("IDMatricula")) + ServicoEstatutoAluno.DaTotalFaltasRecuperaJustificadas(DRLinha("IDMatricula"))
                        TotalHRecuperar = Math.Round(TotalTRecuperar * ValorHora, 2)

                    End If


                    ' Recovered absences are counted in the grand totals as well as in their own
                    ' columns.
                    TotalT += TotalTRecuperar
                    TotalH += TotalHRecuperar

                    ListaTotais.Add(TotalTRecuperar)
                    ListaTotais.Add(TotalHRecuperar)


                    ' The arguments follow the column order exactly: name, 24 monthly values, 2
                    ' recovery values, the rounded grand totals and the process number. Adding or
                    ' moving a column requires changing this list.
                    TableImpressao.Rows.Add(DRLinha("Aluno"),
                                            ListaTotais(0), ListaTotais(1),
                                            ListaTotais(2), ListaTotais(3),
                                            ListaTotais(4), ListaTotais(5),
                                            ListaTotais(6), ListaTotais(7),
                                            ListaTotais(8), ListaTotais(9),
                                            ListaTotais(10), ListaTotais(11),
                                            ListaTotais(12), ListaTotais(13),
                                            ListaTotais(14), ListaTotais(15),
                                            ListaTotais(16), ListaTotais(17),
                                            ListaTotais(18), ListaTotais(19),
                                            ListaTotais(20), ListaTotais(21),
                                            ListaTotais(22), ListaTotais(23),
                                            ListaTotais(24), ListaTotais(25),
                                            Math.Round(TotalT, 2), Math.Round(TotalH, 2),
                                            DRLinha("NProcesso"))
                End If

                ' Runs for every row, so the list may hold duplicates. This is harmless, because
                ' only Contains is checked.
                NumMatriculas.Add(DRLinha("NProcesso"))

            Next

            Return TableImpressao
        End Function

        ''' <summary>
        ''' Obtem dados para o Mapa 26 (Apenas Quantidades de Hora para uma data de datas especifica)
        ''' </summary>
        ''' <param name="IDTurma">Turma</param>
        ''' <param name="ValorFormulaParaMinutosTempoLectivo">Tabela de Horas a calcular</param>
        ''' <param name="ContaFaltasRecuperacao">Contabiliza Faltas de Recuperacao como horas</param>
        ''' <param name="DataInicioImpressao">Data Inicio de Impressao</param>
        ''' <param name="DataFimImpressao">Data de Fim de Impressao</param>
        ''' <returns>DataTable com Dados</returns>
        Public Function ImprimirMapa026(ByVal IDTurma As Integer, _
                                       ByVal ValorFormulaParaMinutosTempoLectivo As Dictionary(Of Integer, Double), _
                                       ByVal ContaFaltasRecuperacao As Boolean, _
                                       ByVal DataInicioImpressao As Date, _
                                       ByVal DataFimImpressao As Date) As DataTable

            ' The result table has only two columns, total hours and process number, one row per
            ' row returned for the whole period.
            Dim TableImpressao As New DataTable
            Dim TableImpressao1 As DataTable
            Dim LDisciplinas As List(Of String)
            Dim LValores As List(Of String)
            Dim ITotalDisciplinas As Integer = 0

            ITotalDisciplinas = ServicoMatricula.DaNumeroTotalDisciplinasTurma(IDTurma)
            'Lista de Valores para as Disciplinas
            LValores = ServicoMatricula.DaListaValoresOfertaCurricular(IDTurma, ITotalDisciplinas)
            LDisciplinas = ServicoMatricula.DaListaDisciplinasPautaTurma(IDTurma, False)

            ' Same padding to 16 entries as the yearly overload, so the relation method receives a
            ' discipline list of the same shape.
            If LDisciplinas.Count < 15 Then
                For I As Integer = LDisciplinas.Count To 15
                    LDisciplinas.Add("0# ")
                Next
            End If

            'Adiciona os campos de TOTAl H e Numero Processo
            TableImpressao.Columns.Add("HTotal", GetType(Double))
            TableImpressao.Columns.Add("NumeroProcesso", GetType(Integer))
            TableImpressao.AcceptChanges()

            'Obtem Dados
            TableImpressao1 = New DataTable
            ' One call covers the whole requested range instead of splitting it by month, so no
            ' pivoting is needed.
            TableImpressao1 = ImprimirRelacaoHorasDisciplinaModuloAlunos(IDTurma, DataInicioImpressao, DataFimImpressao, LDisciplinas, LValores, ValorFormulaParaMinutosTempoLectivo, False)


            Dim TotalH As Double

            'Preenche a Tabela TableImpressao
            For Each DRProcesso As DataRow In TableImpressao1.Rows
                ' TotalH is read directly from the relation result, and TotalT is not copied.
                TotalH = DRProcesso("TotalH")
                TableImpressao.Rows.Add(TotalH, DRProcesso("NProcesso"))
            Next

            ' Clears pending row states before the table is returned, as in the other builders in
            ' this class.
            TableImpressao.AcceptChanges()


            Return TableImpressao

        End Function

#End Region

    End Class

End Namespace
