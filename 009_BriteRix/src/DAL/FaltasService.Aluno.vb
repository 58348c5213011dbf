' Reads a student's absences and the teachers' lesson summaries through SubSonic-built SQL. It
' either lists each absence with the curricular module taught in that lesson, or returns a count
' of absence periods. DaListaFaltasAlunoDiscriminado runs one absence query and one summary query,
' matches them in memory by discipline, period (Tempo) and day, and passes the list to
' CompletaHorasEMotivo. DaTotalTemposFaltasAlunoAM_EF_TR_MT clamps the dates to the enrolment
' date, loads the enrolment's disciplines and situations, then runs per-discipline counts and
' combines them into one number, or -1. Both methods append WHERE, GROUP BY and ORDER BY text to a
' base SELECT in that order.
Imports BriteRix.DALDTOs

Namespace DAL
    Partial Public Class FaltasService

        ''' <summary>
        ''' Devolve as faltas de um Aluno nas disciplinas, discriminadamente por dia.
        ''' </summary>
        ''' <param name="IDMatricula"></param>
        ''' <param name="DataInicio"></param>
        ''' <param name="DataFim"></param>
        ''' <param name="SoFaltasdoAnoLectivo"></param>
        ''' <param name="IDEscola"></param>
        ''' <param name="OrdemNaturalModulos"></param>
        ''' <returns></returns>
        Function DaListaFaltasAlunoDiscriminado(ByVal IDMatricula As Integer, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal SoFaltasdoAnoLectivo As Boolean, _
                                       ByVal IDEscola As Integer, ByVal OrdemNaturalModulos As Boolean) As List(Of DTOFaltasAlunoDisciplinaDiscriminado)

            ' The class service gives the class of the enrolment in both modes; the non-GE-mode
            ' branch uses it only for the summary filter.
            Dim ServicoTurma As New TurmaService()
            Dim MyFaltas As New DataSet
            Dim MySumarios As New DataSet
            Dim Lista As New List(Of DTOFaltasAlunoDisciplinaDiscriminado)
            ' The enrolment is loaded once; its Fk_Aluno goes into every DTO, and in GE mode it is
            ' the absence filter instead of the enrolment id.
            Dim MyMatricula As New Matricula(IDMatricula)

            ' Faltas

            Dim Qry As String

            ' Base absence query: one row per absence line, type and period, with the discipline
            ' reached through the turno offer, curricular offer, distribution and curricular
            ' matrix. It has no WHERE yet; the filter, GROUP BY and ORDER BY are appended below in
            ' that order.
            Qry = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, _
                            LinhaMatriculaFaltum.Columns.DataFalta, _
                            TempoTipoFaltum.Columns.Fk_TipoFalta, _
                            TempoTipoFaltum.Columns.Tempo, _
                            MatrizCurricular.Columns.Fk_Disciplina _
                        ).From(LinhaMatriculaFaltum.Schema) _
                         .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                         .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                         .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                         .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                         .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                         .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                         .BuildSqlStatement()

            ' Sumários

            Dim Qry2 As String

            ' Base summary query: one row per lesson summary with its period number and the module
            ' it covered (order, id, code, designation). Rows are later matched to absences on
            ' FK_Disciplina and Tempo, so both column names must stay in the select list.
            Qry2 = DB.Select(ProfessorSumario.Columns.DataSumario, _
                             ProfessorSumario.Columns.Fk_Disciplina, _
                             ProfessorSumario.Columns.Fk_DistribuicaoModulo, _
                             AnoLectivoTempoLectivo.Columns.Tempo, _
                             DistribuicaoModulo.Columns.Ordem, _
                             ModuloCurricular.Columns.Pk_ModuloCurricular, _
                             ModuloCurricular.Columns.Codigo, _
                             ModuloCurricular.Columns.Designacao _
                        ).From(ProfessorSumario.Schema) _
                         .InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn) _
                         .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn) _
                         .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                         .BuildSqlStatement()

            ' True restricts both queries to this enrolment and the DataInicio..DataFim range.
            ' False (GE mode) widens them to the student across up to three classes of the course,
            ' from any date up to DataFim. Dates go in as dd-MM-yyyy text wrapped in CONVERT, so
            ' the format string and CONVERT's style argument must change together.
            If SoFaltasdoAnoLectivo Then
                ' Faltas da Matrícula no intervalo de datas
                Qry = String.Concat(Qry, _
                                    "WHERE (", LinhaMatricula.Columns.Fk_Matricula, " = ", IDMatricula, ") AND (", _
                                    LinhaMatriculaFaltum.Columns.DataFalta, " BETWEEN CONVERT(DATETIME,'", DataInicio.ToString("dd-MM-yyyy"), "',105) AND CONVERT(DATETIME,'", DataFim.ToString("dd-MM-yyyy"), "',105)) " _
                )

                ' Sumários da Turma da Matrícula no intervalo de datas
                Dim MyIDTurma = ServicoTurma.DaIDTurmaPelaMatricula(IDMatricula)
                ' Summaries are filtered by class, not enrolment, because summaries belong to the
                ' class lessons the absence rows refer to.
                Qry2 = String.Concat(Qry2, _
                                    "WHERE (", ProfessorSumario.Columns.Fk_Turma, " = ", MyIDTurma, ") AND (", _
                                     ProfessorSumario.Columns.DataSumario, " BETWEEN CONVERT(DATETIME,'", DataInicio.ToString("dd-MM-yyyy"), "',105) AND CONVERT(DATETIME,'", DataFim.ToString("dd-MM-yyyy"), "',105)) " _
                )
            Else
                ' ---------------------------------------------------------
                ' Modo GE
                ' Devolve as Faltas até à data

                ' 1) Através da Matrícula, carrega a Turma:

                Dim IDTurmaDaMatricula = ServicoTurma.DaIDTurmaPelaMatricula(IDMatricula)

                ' 2) Através da Turma, carrega as Turmas do Curso.
                Dim Turmas = ServicoTurma.DaLista3TurmasCurso(IDTurmaDaMatricula, IDEscola)

                ' 3) Faltas do Aluno nas Turmas do Curso até à data

                ' Garante pelo menos três elementos na lista
                For NT = Turmas.Count To 3
                    ' Pads with id 0 so Turmas(0), Turmas(1) and Turmas(2) below always exist.
                    ' With one class, NT runs 1 to 3 and adds three zeros, so the list has four
                    ' items and only the first three are used. With four or more classes the loop
                    ' does not run.
                    Turmas.Add(0)
                Next

                ' Filters on the student (Fk_Aluno) instead of the enrolment, so absences from any
                ' enrolment of the student in these classes are returned. There is no start date
                ' here, only DataFim as the upper bound.
                Qry = String.Concat(Qry, _
                                    "WHERE (", Matricula.Columns.Fk_Aluno, " = ", MyMatricula.Fk_Aluno, ") AND (", _
                                     OfertaCurricular.Columns.Fk_Turma, " IN (", Turmas(0), ", ", Turmas(1), ", ", Turmas(2), ")) AND (", _
                                     LinhaMatriculaFaltum.Columns.DataFalta, " <= CONVERT(DATETIME,'", DataFim.ToString("dd-MM-yyyy"), "',105)) " _
                )

                ' Carrega todos os sumários das Turmas até à data
                Qry2 = String.Concat(Qry2, _
                                     "WHERE (", ProfessorSumario.Columns.Fk_Turma, " IN (", Turmas(0), ", ", Turmas(1), ", ", Turmas(2), ")) AND (", _
                                     ProfessorSumario.Columns.DataSumario, " <= CONVERT(DATETIME,'", DataFim.ToString("dd-MM-yyyy"), "',105)) " _
                )
            End If

            ' The GROUP BY names exactly the selected columns, so it acts as DISTINCT. Duplicate
            ' rows that the joins may produce for one absence line, type and period collapse to
            ' one.
            Qry = String.Concat(Qry, _
                                "GROUP BY ", _
                                LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, ", ", _
                                TempoTipoFaltum.Columns.Fk_TipoFalta, ", ", _
                                LinhaMatriculaFaltum.Columns.DataFalta, ", ", _
                                TempoTipoFaltum.Columns.Tempo, ", ", _
                                MatrizCurricular.Columns.Fk_Disciplina, " " _
           )

            ' Newest day first, then periods in ascending order within a day; the returned list
            ' keeps this order.
            Qry = String.Concat(Qry, _
                               "ORDER BY ", _
                               LinhaMatriculaFaltum.Columns.DataFalta, " DESC, ", _
                               TempoTipoFaltum.Columns.Tempo, " ASC" _
           )
            ' Both queries run against the default connection string of the provider named
            ' "SubSonicProvider".
            MyFaltas = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Qry)

            MySumarios = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Qry2)

            For Each MyRowF As DataRow In MyFaltas.Tables(0).Rows

                ' Declarações
                Dim MyTipoFalta As New TipoFaltum(CInt(MyRowF("FK_TipoFalta")))
                ' The discipline is loaded per absence row for its id, used in the summary filter,
                ' and its full name, which goes into the DTO.
                Dim MyDisciplina As New Disciplina(CInt(MyRowF("FK_Disciplina")))

                ' Absence and summary dates are both reduced to short-date strings, so the
                ' comparison further down matches on calendar day only and ignores any time part.
                Dim MyDataFalta As String = UtilService.CDateMinha(CStr(MyRowF.Item("DataFalta"))).ToShortDateString()

                Dim MyDataSumario As String

                ' Inicializações
                Dim MyIDMod As Integer = 0
                ' When no summary matches, the module id stays 0 and both texts stay empty, and
                ' the absence is still added.
                Dim MyStrMod As String = ""
                Dim MyStrModDesignacao As String = ""

                ' DataTable.Select narrows the summaries to the same discipline and period number.
                ' The day is checked inside the loop because it is compared as a formatted string.
                ' For example, an absence in period 3 of discipline 12 only looks at summary rows
                ' with FK_Disciplina 12 and Tempo 3.
                For Each MyRowS As DataRow In MySumarios.Tables(0).Select("FK_Disciplina = " & MyDisciplina.Pk_Disciplina & " AND Tempo = " & CInt(MyRowF("Tempo")) & " ")

                    MyDataSumario = UtilService.CDateMinha(CStr(MyRowS.Item("DataSumario"))).ToShortDateString()

                    If MyDataFalta = MyDataSumario Then
                        ' OrdemNaturalModulos chooses which module label is shown: the module code
                        ' when True, the module's order in the distribution when False.
                        ' TryGetValue falls back to "" when the value cannot be read.
                        If OrdemNaturalModulos Then
                            MyStrMod = ServicoUtil.TryGetValue(Of String)(MyRowS.Item("Codigo"), "")
                        Else
                            MyStrMod = ServicoUtil.TryGetValue(Of String)(MyRowS.Item("Ordem"), "")
                        End If

                        MyIDMod = ServicoUtil.TryGetValue(Of Integer)(MyRowS.Item("PK_ModuloCurricular"), 0)
                        MyStrModDesignacao = ServicoUtil.TryGetValue(Of String)(MyRowS.Item("Designacao"), "")
                        ' The first summary on the same day wins; later summaries for the same
                        ' discipline, period and day are ignored.
                        Exit For
                    End If
                Next

                ' Period is passed twice, as the integer and as its text form.
                Lista.Add(New DTOFaltasAlunoDisciplinaDiscriminado(MyMatricula.Fk_Aluno, _
                                                                   CInt(MyRowF("Pk_LinhaMatriculaFalta")), _
                                                                   MyDataFalta, _
                                                                   CInt(MyRowF("FK_TipoFalta")), _
                                                                   MyTipoFalta.Letra, _
                                                                   CInt(MyRowF("Tempo")), _
                                                                   CStr(MyRowF("Tempo")), _
                                                                   MyDisciplina.Pk_Disciplina, _
                                                                   MyDisciplina.NomeExtenso, _
                                                                   MyIDMod, _
                                                                   MyStrMod, _
                                                                   MyStrModDesignacao))
            Next

            ' CompletaHorasEMotivo is called on the finished list, after every absence has been
            ' matched, and the same list instance is returned.
            CompletaHorasEMotivo(Lista)
            Return Lista
        End Function

        ''' <summary>
        ''' Returns a count of absence periods for one enrolment, or -1. If IDDisciplinaParaConsulta
        ''' is 0, the result is summaries taught minus absences over all disciplines. Otherwise it
        ''' is the absence count of that one discipline. -1 comes back when there is no enrolment
        ''' date, when the range ends before it, or in the NaoPodeFaltar case.
        ''' </summary>
        Public Function DaTotalTemposFaltasAlunoAM_EF_TR_MT(ByVal IDMatricula As Integer, ByVal DataInicio As Date, ByVal DataFim As Date, _
                                                            ByVal DataSituacao As Date, ByVal IDDisciplinaParaConsulta As Integer, _
                                                            ByVal IDTurma As Integer) As Integer

            ' Devolve o número total de Tempos de Faltas de um [Aluno],
            ' tendo em conta que o intervalo de datas começa, no mínimo, na Data da Matrícula.

            Dim DFIM As Date
            ' Becomes True only for a discipline whose situation is not 1 when DataInicio is after
            ' the effective end date and no earlier discipline set TemFLEF or TemFLTR.
            Dim NaoPodeFaltar As Boolean
            Dim MyFaltas As New DataSet
            Dim MySumarios As DataSet
            Dim TemFLTR As Boolean

            Dim DatasEF As List(Of Date)
            Dim MyDisciplinas As List(Of Integer)
            Dim MyDisciplinasSituacoes As List(Of Integer)
            Dim MyMatricula As Matricula

            Dim ILTR As Integer

            Dim Qry As String = ""

            DatasEF = New List(Of Date)

            ' inicialização
            ILTR = -1
            ' Not assigned before use; VB initialises the Integer to 0, and it grows only when
            ' IDDisciplinaParaConsulta is 0.
            Dim TemposAula As Integer
            Dim TemFLEF As Boolean
            ' NLEF totals absence periods of situation-1 disciplines over DataInicio..DataFim;
            ' NLTR totals those of other disciplines over DataInicio..DFIM.
            Dim NLEF As Integer = 0
            Dim NLTR As Integer = 0

            ' inicialização [TemFLEF]
            TemFLEF = False

            NaoPodeFaltar = False

            ' inicialização [TemFLTR]
            TemFLTR = False

            ' Matrícula
            ' ---------------------------------------------------------------------------------------
            MyMatricula = New Matricula(IDMatricula)

            ' ***********************************************************************
            If Not MyMatricula.DataMatriculaHasValue Then
                Return -1
            End If

            ' ***********************************************************************
            ' Primeiro caso
            If DataFim.Date < MyMatricula.DataMatricula.Date Then
                Return -1
            End If

            ' ***********************************************************************
            ' Segundo caso
            If DataInicio.Date < MyMatricula.DataMatricula.Date Then
                ' The range start is moved up to the enrolment date, so absences before enrolling
                ' are never counted. Example: DataInicio 1 Sep and enrolment 15 Sep gives a start
                ' of 15 Sep.
                DataInicio = MyMatricula.DataMatricula.Date

                ' ***********************************************************************
                ' Terceiro caso
                If DataInicio.Date > DataFim.Date Then
                    ' This check looks unreachable after the earlier DataFim check, but it stays
                    ' harmless and keeps the -1 contract if that check changes.
                    Return -1
                End If
            End If

            ' Determina qual será a [DataFim]
            If DataSituacao > DataFim Then
                ' DFIM is the earlier of DataSituacao and DataFim; it caps the range only for
                ' disciplines whose situation is not 1. Example: DataFim 30 Jun and DataSituacao
                ' 10 Mar give DFIM 10 Mar.
                DFIM = DataFim
            Else
                DFIM = DataSituacao
            End If

            ' Disciplinas e Situações da Matrícula
            ' *********************************************************************************************************
            Qry = DB.Select(MatrizCurricular.Columns.Fk_Disciplina, _
                            LinhaMatricula.Columns.Fk_SituacaoMatricula _
                       ).From(LinhaMatricula.Schema) _
                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                        .BuildSqlStatement()

            ' Excludes rows with situation 5 and discipline 323 by fixed id, so those never take
            ' part in any count.
            Qry = String.Concat(Qry, _
                         "WHERE (", LinhaMatricula.Columns.Fk_Matricula, " = ", IDMatricula, ") AND (", LinhaMatricula.Columns.Fk_SituacaoMatricula, " <> 5) AND (", MatrizCurricular.Columns.Fk_Disciplina, " <> 323) " _
            )
            ' Grouping on discipline and situation gives one row per pair. A discipline appearing
            ' in two situations is processed twice, once per situation.
            Qry = String.Concat(Qry, _
                         "GROUP BY ", MatrizCurricular.Columns.Fk_Disciplina, ",", LinhaMatricula.Columns.Fk_SituacaoMatricula, " " _
            )
            ' Sorted by situation id, so the TemFLEF/TemFLTR flags seen by the NaoPodeFaltar test
            ' depend on this order.
            Qry = String.Concat(Qry, _
                         "ORDER BY " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " " _
            )
            MyFaltas = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Qry)

            MyDisciplinasSituacoes = New List(Of Integer)
            MyDisciplinas = New List(Of Integer)

            ' *********************************************************************************************************
            ' Carrega as Disciplinas do Aluno
            If IDDisciplinaParaConsulta = 0 Then
                ' MyDisciplinas and MyDisciplinasSituacoes are filled in step, so index NL refers
                ' to the same row in both lists.
                For Each MyRows As DataRow In MyFaltas.Tables(0).Rows
                    MyDisciplinas.Add(CInt(MyRows.Item("Fk_Disciplina")))
                    MyDisciplinasSituacoes.Add(CInt(MyRows.Item("Fk_SituacaoMatricula")))
                Next
            Else
                ' With a discipline given, only rows of that discipline are kept. If the enrolment
                ' lacks it, both lists stay empty and the result is 0.
                For Each MyRows As DataRow In MyFaltas.Tables(0).Rows
                    If CInt(MyRows.Item("Fk_Disciplina")) = IDDisciplinaParaConsulta Then
                        MyDisciplinas.Add(CInt(MyRows.Item("Fk_Disciplina")))
                        MyDisciplinasSituacoes.Add(CInt(MyRows.Item("Fk_SituacaoMatricula")))
                    End If
                Next
            End If

            ' Ciclo de Faltas por Disciplina.
            ' -----------------------------------------------------------------------------------------
            For NL = 0 To MyDisciplinas.Count - 1

                MyFaltas = New DataSet
                MySumarios = New DataSet

                ' Situation 1 counts absences over the whole DataInicio..DataFim range; any other
                ' situation counts only up to DFIM, and only if DataInicio is not after DFIM.
                If MyDisciplinasSituacoes(NL) = 1 Then
                    TemFLEF = True

                    ' Faltas
                    ' -------------------------------------------
                    Qry = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta _
                    ).From(LinhaMatriculaFaltum.Schema) _
                    .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                    .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                    .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                    .BuildSqlStatement()

                    ' O array MyDisciplinas[NL] define a Disciplina em [NL]
                    Qry = String.Concat(Qry, _
                         "WHERE (", LinhaMatricula.Columns.Fk_Matricula, " = ", IDMatricula, ") AND (", MatrizCurricular.Columns.Fk_Disciplina, " = ", MyDisciplinas(NL), ") AND (", _
                         LinhaMatriculaFaltum.Columns.DataFalta, " BETWEEN CONVERT(DATETIME,'", DataInicio.ToString("dd-MM-yyyy"), "',105) AND CONVERT(DATETIME,'", DataFim.ToString("dd-MM-yyyy"), "',105)) " _
                    )
                    ' Grouping by absence line and period makes each row one absence period. One
                    ' absence line covering two periods adds 2 to NLEF.
                    Qry = String.Concat(Qry, _
                         "GROUP BY " & LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta & ", " & TempoTipoFaltum.Columns.Tempo & " " _
                    )

                    MyFaltas = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Qry)

                    ' Total de Faltas em Disciplinas com Situação 1
                    NLEF = NLEF + MyFaltas.Tables(0).Rows.Count

                ElseIf (DataInicio <= DFIM) Then
                    ' DataInicio and DFIM do not change inside the loop, so this condition gives
                    ' the same answer for every non-situation-1 discipline.
                    TemFLTR = True

                    Qry = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta _
                    ).From(LinhaMatriculaFaltum.Schema) _
                    .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                    .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                    .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                    .BuildSqlStatement()

                    Qry = String.Concat(Qry, _
                         "WHERE (", LinhaMatricula.Columns.Fk_Matricula, " = ", IDMatricula, ") AND (", MatrizCurricular.Columns.Fk_Disciplina, " = ", MyDisciplinas(NL), ") AND (", _
                         LinhaMatriculaFaltum.Columns.DataFalta, " BETWEEN CONVERT(DATETIME,'", DataInicio.ToString("dd-MM-yyyy"), "',105) AND CONVERT(DATETIME,'", DFIM.ToString("dd-MM-yyyy"), "',105)) " _
                    )
                    Qry = String.Concat(Qry, _
                         "GROUP BY " & LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta & ", " & TempoTipoFaltum.Columns.Tempo & " " _
                    )

                    MyFaltas = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Qry)

                    ' Total de Faltas até à data de fim efectiva
                    NLTR = NLTR + MyFaltas.Tables(0).Rows.Count

                ElseIf Not TemFLEF And Not TemFLTR Then
                    NaoPodeFaltar = True
                Else
                    NaoPodeFaltar = False
                End If

                ' Sumários (tempos de aula dados)
                ' -------------------------------------------
                If IDDisciplinaParaConsulta = 0 Then
                    If MyDisciplinasSituacoes(NL) = 1 Then
                        Qry = DB.Select().From(ProfessorSumario.Schema).BuildSqlStatement()
                        Qry = String.Concat(Qry, _
                             "Where(", ProfessorSumario.Columns.Fk_Turma, " = ", IDTurma, ") AND (", ProfessorSumario.Columns.Fk_Disciplina, " = ", MyDisciplinas(NL), ") " _
                        )
                        ' Keeps summaries with no turno offer (0) or with a turno offer held by
                        ' this enrolment in situations 1, 2, 3, 4 or 6. The student's turno
                        ' sessions count, but other turnos' sessions do not.
                        Qry = String.Concat(Qry, _
                             " AND ((", ProfessorSumario.Columns.Fk_OfertaTurno, " = 0) OR (", ProfessorSumario.Columns.Fk_OfertaTurno, " IN (SELECT ", LinhaMatricula.Columns.Fk_OfertaTurno, _
                             " FROM ", Tables.LinhaMatricula, " WHERE (", LinhaMatricula.Columns.Fk_Matricula, " = ", IDMatricula, ") AND (", LinhaMatricula.Columns.Fk_SituacaoMatricula, _
                             " IN (1, 2, 3, 4, 6)) GROUP BY ", LinhaMatricula.Columns.Fk_OfertaTurno, "))) " _
                        )
                        Qry = String.Concat(Qry, _
                             "AND (", ProfessorSumario.Columns.DataSumario, " BETWEEN CONVERT(DATETIME,'", DataInicio.ToString("dd-MM-yyyy"), "',105) AND CONVERT(DATETIME,'", DataFim.ToString("dd-MM-yyyy"), "',105)) " _
                        )

                        MySumarios = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Qry)
                        ' Each summary row is one period taught, so TemposAula counts lessons
                        ' given in the discipline within the same range as its absences.
                        TemposAula = TemposAula + MySumarios.Tables(0).Rows.Count

                    ElseIf (DataInicio <= DFIM) Then
                        Qry = DB.Select().From(ProfessorSumario.Schema).BuildSqlStatement()
                        Qry = String.Concat(Qry, _
                             "Where(", ProfessorSumario.Columns.Fk_Turma, " = ", IDTurma, ") AND (", ProfessorSumario.Columns.Fk_Disciplina, " = ", MyDisciplinas(NL), ") " _
                        )
                        Qry = String.Concat(Qry, _
                             " AND ((", ProfessorSumario.Columns.Fk_OfertaTurno, " = 0) OR (", ProfessorSumario.Columns.Fk_OfertaTurno, " IN (SELECT ", LinhaMatricula.Columns.Fk_OfertaTurno, _
                             " FROM ", Tables.LinhaMatricula, " WHERE (", LinhaMatricula.Columns.Fk_Matricula, " = ", IDMatricula, ") AND (", LinhaMatricula.Columns.Fk_SituacaoMatricula, _
                             " IN (1, 2, 3, 4, 6)) GROUP BY ", LinhaMatricula.Columns.Fk_OfertaTurno, "))) " _
                        )
                        ' Uses DFIM as the upper bound, matching the range used for NLTR above, so
                        ' taught and missed periods cover the same dates.
                        Qry = String.Concat(Qry, _
                             "AND (", ProfessorSumario.Columns.DataSumario, " BETWEEN CONVERT(DATETIME,'", DataInicio.ToString("dd-MM-yyyy"), "',105) AND CONVERT(DATETIME,'", DFIM.ToString("dd-MM-yyyy"), "',105)) " _
                        )

                        MySumarios = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Qry)
                        TemposAula = TemposAula + MySumarios.Tables(0).Rows.Count
                    End If
                End If

            Next

            ' Resultado
            ' *******************************************************************************************************
            If TemFLEF Then
                If IDDisciplinaParaConsulta = 0 Then
                    ILTR = TemposAula - (NLEF + NLTR)
                Else
                    ILTR = NLEF + NLTR
                End If
            ElseIf NaoPodeFaltar Then
                ' Reached only when there are no situation-1 disciplines and every other
                ' discipline fell outside the DataInicio..DFIM range.
                ILTR = -1
            ElseIf IDDisciplinaParaConsulta = 0 Then
                ' With no disciplines at all, the loop never runs and this yields 0 - 0 = 0.
                ILTR = TemposAula - NLTR
            Else
                ILTR = NLTR
            End If

            Return ILTR

        End Function

    End Class
End Namespace
