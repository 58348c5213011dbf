' Builds the DataTables behind several printed reports: absence maps by module for a class, a list
' of disciplines by course, a per-student check against an absence limit, a photo roster with six
' students per row, and a list of companies with their monitors. Each function first defines its
' output columns. It then queries through SubSonic's DB.Select builder, or through raw SQL run by
' ServicoUtil.GetDataSet, and appends rows in the order its loops produce them. ServicoTurma,
' ServicoFaltas and ServicoMatricula supply the student lists, absence totals and situation data.
' No state is kept between calls. Counts of absence time units are multiplied by the caller's
' ValorFormulaParaMinutosTempoLectivo and rounded to two places before printing.
Imports System.Collections.Generic
Imports System.Linq
Imports SubSonic
Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT


Namespace DAL
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Gives one row per discipline of the class and per enrolment in ListaIDMatricula, laid out
    ''' discipline first and then student. Each absence time unit is tagged with the module it falls
    ''' in, found by its date. Distinct module labels become up to seven column pairs holding the
    ''' scaled count and the label, followed by a total. The label is the module's Codigo when
    ''' OrdemNaturalModulos is set; otherwise it is the module's Ordem in the student's
    ''' distribution.
    ''' </summary>
    Function ImprimirMapa041(ByVal IDTurma As Integer, ByVal ListaIDMatricula As List(Of Integer), ByVal OrdemNaturalModulos As Boolean, ByVal ValorFormulaParaMinutosTempoLectivo As Double) As DataTable

        ' 18 columns in all: three identity columns, seven count/label pairs and Total. The value
        ' list built for each student below must match this count and order exactly.
        Dim TabelaImprimir As New DataTable
        TabelaImprimir.Columns.Add("Num_Processo", GetType(Integer))
        TabelaImprimir.Columns.Add("NomeAluno", GetType(String))
        TabelaImprimir.Columns.Add("Disciplina", GetType(String))
        TabelaImprimir.Columns.Add("Faltas_Mod1", GetType(Double))
        TabelaImprimir.Columns.Add("Primeiro_Mod", GetType(String))
        TabelaImprimir.Columns.Add("Faltas_Mod2", GetType(Double))
        TabelaImprimir.Columns.Add("Segundo_Mod", GetType(String))
        TabelaImprimir.Columns.Add("Faltas_Mod3", GetType(Double))
        TabelaImprimir.Columns.Add("Terceiro_Mod", GetType(String))
        TabelaImprimir.Columns.Add("Faltas_Mod4", GetType(Double))
        TabelaImprimir.Columns.Add("Quarto_Mod", GetType(String))
        TabelaImprimir.Columns.Add("Faltas_Mod5", GetType(Double))
        TabelaImprimir.Columns.Add("Quinto_Mod", GetType(String))
        TabelaImprimir.Columns.Add("Faltas_Mod6", GetType(Double))
        TabelaImprimir.Columns.Add("Sexto_Mod", GetType(String))
        TabelaImprimir.Columns.Add("Faltas_Mod7", GetType(Double))
        TabelaImprimir.Columns.Add("Setimo_Mod", GetType(String))
        TabelaImprimir.Columns.Add("Total", GetType(Double))

        TabelaImprimir.AcceptChanges()

        Dim i As Integer

        ' Absence type keys passed to the module lookup. ImprimirMapa053 counts the same set {1,
        ' 3, 4}.
        Dim ListaTiposFaltas As New List(Of Integer)
        ListaTiposFaltas.Add(1) 'Assinala falta
        ListaTiposFaltas.Add(3) 'Assinala retenção
        ListaTiposFaltas.Add(4)

        i = 1

        ' Each discipline is handled on its own, so module slots can differ from one discipline to
        ' the next, and the same column can mean a different module in different rows.
        For Each DTODisc As DTODisciplinasTurma In ServicoTurma.DaListaDisciplinasTurma(IDTurma, ValorFormulaParaMinutosTempoLectivo)

            ' Every TempoTipoFalta key is in the GROUP BY, so each result row is one recorded
            ' absence time unit for one of the listed enrolments in this discipline, ordered by
            ' date.
            Dim DsFIltrado As DataSet = DB.Select(New Aggregate(LinhaMatriculaFaltum.DataFaltaColumn, "Data", AggregateFunction.GroupBy), _
                                         New Aggregate(TipoFaltum.LetraColumn, "Falta", AggregateFunction.GroupBy), _
                                         New Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy), _
                                           New Aggregate(TempoTipoFaltum.Pk_TempoTipoFaltaColumn, "IDTempo", AggregateFunction.GroupBy), _
                                           New Aggregate(TempoTipoFaltum.TempoColumn, "Tempo", AggregateFunction.GroupBy), _
                                           New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy), _
                                           New Aggregate(MatrizCurricular.Fk_ComponenteFormacaoColumn, "IDComponenteFormacao", AggregateFunction.GroupBy), _
                                         New Aggregate(LinhaMatricula.Fk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy)).From(LinhaMatriculaFaltum.Schema) _
                                                                                                        .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                                                                                                         .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                                                                                                          .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                                                                                                          .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                                                                                          .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                                                                                          .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                                                                                          .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                                                                                          .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                                                                                           .Where(LinhaMatricula.Columns.Fk_Matricula).In(ListaIDMatricula) _
                                                                                                      .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(DTODisc.Pk_Disciplina).OrderAsc(LinhaMatriculaFaltum.Columns.DataFalta).ExecuteDataSet
            ' Working table with one row per absence time unit and the module label it was given.
            ' Only IDMatricula and Modulo are read again below.
            Dim NovaTabela As New DataTable
            NovaTabela.Columns.Add("IDMatricula", GetType(Integer))
            NovaTabela.Columns.Add("Data", GetType(String))
            NovaTabela.Columns.Add("Modulo", GetType(String))
            NovaTabela.Columns.Add("Faltas", GetType(String))
            NovaTabela.Columns.Add("Tempos", GetType(Integer))
            NovaTabela.AcceptChanges()

            Dim Dv2 As DataView = DsFIltrado.Tables(0).DefaultView()
            Dv2.Sort = "Disciplina"
            For Each DR2 As DataRowView In Dv2
                Dim StrModulo As String = ""

                ' Start and end dates are both the absence date, so the lookup covers that one
                ' day. Only the first module returned is used.
                Dim NumModulo As List(Of Integer) = ServicoFaltas.DaListaModulosFaltasAlunoDisciplina(IDTurma, CInt(DR2("IDMatricula")), DTODisc.Pk_Disciplina, UtilService.CDateMinha(DR2("Data")).Date, UtilService.CDateMinha(DR2("Data")).Date, ListaTiposFaltas, CInt(DR2("IDComponenteFormacao")))

                If NumModulo.Count <> 0 Then
                    If OrdemNaturalModulos Then
                        Dim Modulo As New ModuloCurricular(NumModulo(0))
                        ' When no ModuloCurricular record exists for the key, the label stays
                        ' empty.
                        If Not Modulo.IsNew Then
                            StrModulo = Modulo.Codigo
                        End If
                    Else

                        ' Gets the position (Ordem) of the module in the student's curricular
                        ' distribution for this discipline. GROUP BY folds duplicates, and the
                        ' first row is used.
                        Dim SqlOrdem As String

                        SqlOrdem = "SELECT M_DistribuicaoModulo.Ordem "
                        SqlOrdem &= "FROM M_DistribuicaoModulo INNER JOIN M_LinhaMatriculaModulo ON M_DistribuicaoModulo.PK_DistribuicaoModulo = M_LinhaMatriculaModulo.FK_DistribuicaoModulo INNER JOIN M_LinhaMatricula ON M_LinhaMatriculaModulo.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula INNER JOIN M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular "
                        SqlOrdem &= "WHERE (M_DistribuicaoModulo.FK_ModuloCurricular = " & NumModulo(0) & ") AND (M_LinhaMatricula.FK_Matricula = " & CInt(DR2("IDMatricula")) & ") AND (C_MatrizCurricular.FK_Disciplina = " & DTODisc.Pk_Disciplina & ") "
                        SqlOrdem &= "GROUP BY M_DistribuicaoModulo.Ordem"

                        Dim DSOrdem As DataSet = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SqlOrdem)
                        If DSOrdem.Tables(0).Rows.Count <> 0 Then
                            ' The Ordem value is converted implicitly to text, so later grouping
                            ' and sorting treat it as a string.
                            StrModulo = DSOrdem.Tables(0).Rows(0)(0)
                        End If

                    End If
                End If

                ' Absences with no module found keep an empty label. They are still counted under
                ' the '' slot further down.
                NovaTabela.Rows.Add(CInt(DR2("IDMatricula")), DR2("Data"), StrModulo, "(" & DR2("Falta") & ")", DR2("Tempo"))
            Next

            Dim ListaModulos As New List(Of String)

            ' Sorting by label puts equal labels next to each other, so comparing each one with
            ' the previous gives the distinct list. Because ModuloAnterior starts as "", an empty
            ' label is never added as a real module.
            Dim Dw As DataView = NovaTabela.DefaultView
            Dw.Sort = "Modulo"
            Dim ModuloAnterior As String = ""
            For Each Drv As DataRowView In Dw

                ' Order is by text, not by number. For example, labels 1, 2 and 10 become the
                ' slots 1, 10, 2.
                If ModuloAnterior <> CStr(Drv("Modulo")) Then
                    ListaModulos.Add(Drv("Modulo"))
                End If
                ModuloAnterior = Drv("Modulo")

            Next

            ' Pads the list to exactly seven slots, one per module column pair. Three modules
            ' found gives 3 to 6, so four blank slots are added. With eight or more distinct
            ' modules nothing is added, and only the first seven are printed in the row.
            For i1 = ListaModulos.Count To 6
                ListaModulos.Add("")
            Next

            ' Every listed enrolment gets a row for this discipline, even one with no absences in
            ' it. Its module cells are 0.
            For Aluno = 0 To ListaIDMatricula.Count - 1
                Dim MAT As New Matricula(ListaIDMatricula(Aluno))
                Dim Al As New IdentAluno(MAT.Fk_Aluno)

                Dim ListaLinhaValores As New List(Of String)

                ListaLinhaValores.Add(Al.NumeroProcesso)
                ListaLinhaValores.Add(Al.Nome)
                ListaLinhaValores.Add(DTODisc.NomeExtenso)

                Dim TempoDisciplinaEspecifica As Integer = 0

                Dim TotalTempoCurso As Double = 0

                For i = 0 To ListaModulos.Count - 1
                    ' Counts the student's absence rows for this label. A padding slot ('')
                    ' matches the rows that had no module, and that count never reaches a printed
                    ' cell or the total.
                    Dim Nlinhas As Integer = NovaTabela.Select("IDMatricula = " & ListaIDMatricula(Aluno) & " AND Modulo = '" & ListaModulos(i) & "'").Length

                    TempoDisciplinaEspecifica += Nlinhas

                    ' Worked example: 3 rows at a factor of 0.75 give 2.25.
                    Dim NlinhasMultiplicado As Double = Math.Round(Nlinhas * ValorFormulaParaMinutosTempoLectivo, 2)

                    ' Only real module slots add to the total, so absences with no module are left
                    ' out of Total.
                    If ListaModulos(i) <> "" Then
                        TotalTempoCurso += NlinhasMultiplicado

                    End If

                    ' Only slots 0 to 6 are written. A count in an eighth or later module still
                    ' adds to TotalTempoCurso, so Total can be larger than the sum of the printed
                    ' cells.
                    If i < 7 Then
                        ' A blank slot writes "0", and the DataTable converts it to Double when
                        ' the row is added.
                        ListaLinhaValores.Add(If(ListaModulos(i) = "", "0", CStr(NlinhasMultiplicado)))
                        ListaLinhaValores.Add(ListaModulos(i))
                    End If
                Next
                ' Padding guarantees at least seven slots, so the list is always 3 + 14 + 1 = 18
                ' values, one per column.
                ListaLinhaValores.Add(Math.Round(TotalTempoCurso, 2))
                ' The discipline with key 323 is computed but left off the report. ImprimirMapa053
                ' excludes the same key in its SQL.
                If DTODisc.Pk_Disciplina <> 323 Then
                    TabelaImprimir.Rows.Add(ListaLinhaValores.ToArray)
                End If

            Next

        Next

        Return TabelaImprimir

    End Function

    ''' <summary>
    ''' Lists each distinct pair of discipline name and course name linked through a curricular
    ''' matrix, sorted by discipline and then course. GROUP BY folds pairs that appear in several
    ''' matrix rows.
    ''' </summary>
    Function ImprimirDisciplinasCursosMatriz() As DataTable

        Dim TabelaImprimir As New DataTable
        TabelaImprimir.Columns.Add("Disciplina", GetType(String))
        TabelaImprimir.Columns.Add("Curso", GetType(String))
        TabelaImprimir.AcceptChanges()

        Dim Ds As New DataSet


        Ds = DB.Select(New Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy), _
                             New Aggregate(Curso.NomeColumn, "Curso", AggregateFunction.GroupBy)) _
                        .From(Disciplina.Schema) _
                        .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                        .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).OrderAsc(Disciplina.Columns.NomeExtenso, Curso.Columns.Nome).ExecuteDataSet


        For Each Dr As DataRow In Ds.Tables(0).Rows

            TabelaImprimir.Rows.Add(Dr("Disciplina"), Dr("Curso"))
            ' Marks each added row as unchanged, so the returned table has no pending changes.
            TabelaImprimir.AcceptChanges()

        Next

        Return TabelaImprimir

    End Function


    ''' <summary>
    ''' Gives one row per student of the class: absence time units between DataInicio and DataFim,
    ''' their scaled value, the margin left before MaximoFaltas, and the date the limit was reached
    ''' when the margin is zero or below.
    ''' </summary>
    Function ImprimirMapa053(ByVal IDTurma As Integer, ByVal MaximoFaltas As Double, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal ValorFormulaParaMinutosTempoLectivo As Double) As DataTable

        Dim TabelaImprimir As New DataTable
        TabelaImprimir.Columns.Add("Nome", GetType(String))
        TabelaImprimir.Columns.Add("F_Tempos", GetType(Double))
        TabelaImprimir.Columns.Add("F_Horas", GetType(Double))
        TabelaImprimir.Columns.Add("Diferenca", GetType(Double))
        TabelaImprimir.Columns.Add("Data_Limite", GetType(String))

        TabelaImprimir.AcceptChanges()

        Dim Ds As New DataSet

        Dim ListaAlunoTurma As List(Of DTOListaAlunosDirectorTurma)

        ' Enrolment situation keys that send a student down the dated path. ImprimirMapa039 prints
        ' these keys as AM, TR, EF and MT.
        Dim ListaSituacoesAccept As New List(Of Integer)
        ListaSituacoesAccept.Add(2)
        ListaSituacoesAccept.Add(3)
        ListaSituacoesAccept.Add(4)
        ListaSituacoesAccept.Add(6)

        ListaAlunoTurma = ServicoTurma.DaListaAlunosTurma(IDTurma)
        For Each DTOAl As DTOListaAlunosDirectorTurma In ListaAlunoTurma

            Dim Faltas_Tempos As Integer = 0
            Dim Faltas_Horas As Double = 0
            Dim Data_limite As String = ""

            Dim AlunoSituacao As Boolean = False

            Dim Faltas As Integer = 0

            Dim DataSituacaoAluno As Date
            ' Looks for enrolment lines of this student in one of those situations, grouped by
            ' situation date. Only the first row's date is used.
            Dim Ds_Situacao As DataSet = DB.Select(New Aggregate(LinhaMatricula.DataSituacaoColumn, "DataSituacao", AggregateFunction.GroupBy), _
                                              New Aggregate(LinhaMatricula.Fk_MatriculaColumn, AggregateFunction.GroupBy), _
                                              New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, AggregateFunction.GroupBy) _
                                               ) _
                                               .From(LinhaMatricula.Schema) _
                                               .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(DTOAl.IDMatricula) _
                                               .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(ListaSituacoesAccept) _
                                                .ExecuteDataSet

            ' No matching line, or a null situation date, sends the student to the plain count
            ' below.
            If Ds_Situacao.Tables(0).Rows.Count = 0 Then
                AlunoSituacao = False
            Else
                If Ds_Situacao.Tables(0).Rows(0)(0) Is DBNull.Value Then
                    AlunoSituacao = False
                Else
                    AlunoSituacao = True
                    DataSituacaoAluno = UtilService.CDateMinha(Ds_Situacao.Tables(0).Rows(0)(0)).Date
                End If

            End If


            If AlunoSituacao Then

                ' For students with such a situation, the helper gets the situation date as well.
                ' A negative result is printed as 0.
                Faltas = ServicoFaltas.DaTotalTemposFaltasAlunoAM_EF_TR_MT(DTOAl.IDMatricula, DataInicio, DataFim, DataSituacaoAluno, 0, IDTurma)
                If Faltas < 0 Then
                    Faltas_Tempos = 0
                Else
                    Faltas_Tempos = Faltas
                End If


            Else


                ' The builder only produces the SELECT and its joins. The WHERE and GROUP BY
                ' clauses are added as text right after it.
                Dim Sql As String = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta) _
                                        .From(LinhaMatriculaFaltum.Schema) _
                                        .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                               .BuildSqlStatement

                ' Dates are written as dd-MM-yyyy and read back with CONVERT style 105, which
                ' expects that same day-month-year layout. BETWEEN includes both end dates.
                Sql &= "WHERE (" & LinhaMatricula.Columns.Fk_Matricula & " = " & DTOAl.IDMatricula & ") AND (" & LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) AND (" & MatrizCurricular.Columns.Fk_Disciplina & " <> 323) "
                Sql &= "GROUP BY " & LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta & ""

                Dim Ds_Faltas As DataSet = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Sql)

                Dim ListaLinhasMatriculaFaltas As New List(Of Integer)

                For Each DR As DataRow In Ds_Faltas.Tables(0).Rows

                    ListaLinhasMatriculaFaltas.Add(CInt(DR("Pk_LinhaMatriculaFalta")))

                Next

                ' Keeps the IN list below from being empty when the student had no absence lines
                ' in the range.
                If ListaLinhasMatriculaFaltas.Count = 0 Then ListaLinhasMatriculaFaltas.Add(-1)


                ' Counts the time units of types 1, 3 and 4 in the lines found. Each
                ' TempoTipoFalta row is one unit.
                Ds_Faltas = DB.Select(TempoTipoFaltum.Columns.Pk_TempoTipoFalta) _
                .From(TempoTipoFaltum.Schema) _
                .Where(TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta).In(ListaLinhasMatriculaFaltas) _
                    .And(TempoTipoFaltum.Columns.Fk_TipoFalta).In((New Integer() {1, 3, 4}).ToList()) _
                    .ExecuteDataSet


                Faltas = Ds_Faltas.Tables(0).Rows.Count
                Faltas_Tempos = Faltas
            End If

            ' Example with a factor of 0.75 and MaximoFaltas 8: 10 units give 7.5, so Diferenca is
            ' 0.5. 11 units give 8.25, so Diferenca is −0.25 and the limit date is looked up.
            Faltas_Horas = Math.Round(Faltas_Tempos * ValorFormulaParaMinutosTempoLectivo, 2)

            Dim Diferenca As Double = Math.Round(MaximoFaltas - Faltas_Horas, 2)

            If Diferenca <= 0 Then
                ' CInt rounds MaximoFaltas to an integer, half to even, so 8.5 becomes 8. The
                ' comparison above used the unrounded value.
                Data_limite = ServicoFaltas.DaDiaAtingiuLimiteFaltas(DTOAl.IDMatricula, DataInicio, DataFim, CInt(MaximoFaltas), ValorFormulaParaMinutosTempoLectivo)
            End If

            ' Data_limite stays empty while the student is under the limit.
            TabelaImprimir.Rows.Add(DTOAl.NomeAluno, Faltas_Tempos, Faltas_Horas, Diferenca, Data_limite)
            TabelaImprimir.AcceptChanges()

        Next


        Return TabelaImprimir

    End Function

    ''' <summary>
    ''' Lays out the class as a grid with six students per row. Columns are grouped by field, so
    ''' slot n of a row uses NumAluno_n, Foto_n, NomeAluno_n and SituacaoAluno_n.
    ''' </summary>
    Function ImprimirMapa039(ByVal IDTurma As Integer, ByVal NumPautaTurmaProcesso As Boolean, ByVal OrdemAlfabetica As Boolean) As DataTable
        Dim TabelaImprimir As New DataTable
        Dim ContadorAlunos As Integer = 0
        Dim ListaAlunosTurma As List(Of DTOListaAlunosDirectorTurma)

        For NumAluno As Integer = 1 To 6
            TabelaImprimir.Columns.Add("NumAluno_" & NumAluno, GetType(Integer))
            TabelaImprimir.AcceptChanges()
        Next

        For Foto = 1 To 6
            TabelaImprimir.Columns.Add("Foto_" & Foto, GetType(Byte()))
            TabelaImprimir.AcceptChanges()
        Next

        For NomeAluno As Integer = 1 To 6
            TabelaImprimir.Columns.Add("NomeAluno_" & NomeAluno, GetType(String))
            TabelaImprimir.AcceptChanges()
        Next

        For SituacaoAluno As Integer = 1 To 6
            TabelaImprimir.Columns.Add("SituacaoAluno_" & SituacaoAluno, GetType(String))
            TabelaImprimir.AcceptChanges()
        Next

        ListaAlunosTurma = ServicoTurma.DaListaAlunosTurma(IDTurma)


        ' Alphabetical order takes priority. Otherwise the list is sorted by process number or by
        ' class order number.
        If OrdemAlfabetica Then
            ListaAlunosTurma.Sort(New ComparadorDTOAlunosTurma)
        ElseIf NumPautaTurmaProcesso Then
            ListaAlunosTurma.Sort(New ComparadorDTOAlunosTurmaProcesso)
        Else
            ListaAlunosTurma.Sort(New ComparadorDTOAlunosTurmaOrdem)
        End If


        ' Example: 14 students give rows starting at 0, 6 and 12. The last row holds students 12
        ' and 13 plus four blank slots.
        For i = 0 To ListaAlunosTurma.Count - 1 Step 6
            Dim TabelaProcessos As New List(Of Integer)
            Dim ListaImagens As New List(Of Byte())
            Dim Alunos As New List(Of String)
            Dim Situacoes As New List(Of String)

            For j = i To i + 5
                If j <= ListaAlunosTurma.Count - 1 Then

                    ' The printed number follows NumPautaTurmaProcesso alone, even when the list
                    ' was sorted alphabetically.
                    If NumPautaTurmaProcesso Then
                        TabelaProcessos.Add(ListaAlunosTurma(j).Processo)
                    Else
                        TabelaProcessos.Add(ListaAlunosTurma(j).NumOrdem)
                    End If


                    Dim Foto As New BriteRix.DALIMAGENS.Imagem(DALIMAGENS.Imagem.Columns.Fk_Aluno, ListaAlunosTurma(j).FK_Aluno)
                    ListaImagens.Add(Foto.ImagemX)
                    ' Keeps the first and last words of the trimmed name, so "Ana Maria Silva"
                    ' becomes "Ana Silva". A one-word name appears twice.
                    Dim Nomes() As String = Split(Trim(ListaAlunosTurma(j).NomeAluno), " ")
                    Alunos.Add(Nomes(0) & " " & Nomes(UBound(Nomes)))

                    ' The helper returns fields separated by '#'. The first field is the situation
                    ' key, parsed with CInt and mapped to a short code. Any other key prints as X.
                    Dim Situacao() As String = Split(ServicoMatricula.DaDadosSituacaoAlunoPelaMatricula(ListaAlunosTurma(j).IDMatricula), "#")
                    Select Case CInt(Situacao(0))
                        Case 2
                            Situacoes.Add("AM")
                        Case 3
                            Situacoes.Add("TR")
                        Case 4
                            Situacoes.Add("EF")
                        Case 6
                            Situacoes.Add("MT")
                        Case Else
                            Situacoes.Add("X")
                    End Select
                Else

                    ' Blank slots keep all four lists at six entries, so the fixed indexes 0 to 5
                    ' below are always valid.
                    TabelaProcessos.Add(0)
                    ListaImagens.Add(Nothing)
                    Alunos.Add("")
                    Situacoes.Add("")

                End If

            Next

            TabelaImprimir.Rows.Add(TabelaProcessos(0), TabelaProcessos(1), TabelaProcessos(2), TabelaProcessos(3), TabelaProcessos(4), TabelaProcessos(5), _
                         ListaImagens(0), ListaImagens(1), ListaImagens(2), ListaImagens(3), ListaImagens(4), ListaImagens(5), _
                         Alunos(0), Alunos(1), Alunos(2), Alunos(3), Alunos(4), Alunos(5), _
                         Situacoes(0), Situacoes(1), Situacoes(2), Situacoes(3), Situacoes(4), Situacoes(5))
            TabelaImprimir.AcceptChanges()
        Next

        Return TabelaImprimir

    End Function

    ''' <summary>
    ''' An IDEmpresa of 0 lists every company, and any other value filters by that company. The
    ''' inner join gives one row per monitor and leaves out companies that have none.
    ''' </summary>
    Function ImprimirMapa054(ByVal IDEmpresa As Integer) As DataTable

        Dim TabelaImprimir As New DataTable
        TabelaImprimir.Columns.Add("Empresa", GetType(String))
        TabelaImprimir.Columns.Add("Monitor", GetType(String))
        TabelaImprimir.AcceptChanges()

        Dim Ds As New DataSet

        If IDEmpresa = 0 Then
            Ds = DB.Select(Empresa.Columns.DesignacaoSocial, _
                            MonitorEmpresa.Columns.Nome) _
                       .From(Empresa.Schema) _
                       .InnerJoin(MonitorEmpresa.Fk_EmpresaColumn, Empresa.Pk_EmpresaColumn) _
                          .ExecuteDataSet
        Else
            Ds = DB.Select(Empresa.Columns.DesignacaoSocial, _
                             MonitorEmpresa.Columns.Nome) _
                        .From(Empresa.Schema) _
                        .InnerJoin(MonitorEmpresa.Fk_EmpresaColumn, Empresa.Pk_EmpresaColumn) _
                        .Where(MonitorEmpresa.Columns.Fk_Empresa).IsEqualTo(IDEmpresa) _
                           .ExecuteDataSet

        End If



        For Each Dr As DataRow In Ds.Tables(0).Rows

            ' Result columns are read by their database names, DesignacaoSocial and Nome, and
            ' copied into the report columns Empresa and Monitor.
            TabelaImprimir.Rows.Add(Dr("DesignacaoSocial"), Dr("Nome"))
            TabelaImprimir.AcceptChanges()

        Next

        Return TabelaImprimir

    End Function

End Class
End Namespace
