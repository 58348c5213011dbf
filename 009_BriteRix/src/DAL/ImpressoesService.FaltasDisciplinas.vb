' Builds the data for an absence map of a class over a date range: for each student and subject it
' gives the lesson units taught, the absences, the absences recovered and the net absence
' percentage. The current class's subjects are split into pages of up to eleven, and the method
' returns one DataTable per page, each with a fixed 58-column layout filled by position. It first
' loads the class's student list and runs five queries: subjects, enrolment situations, lesson
' summaries, absences and recoveries. Every figure after that comes from in-memory
' DataTable.Select filters over those results. Only the last page also gets each student's overall
' totals in the _Total columns, labelled GLOBAL.
Imports System.Data.SqlClient
Imports System.Web
Imports MilaLia.Core
Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Text
Imports MilaLia.Core.Extensions.Framework
Imports BriteRix.Historicos.Fenix
Imports ServiceStack.Text

Namespace DAL
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' IDTurmaAtual picks the subjects and the students listed. LTurmas limits the situations,
        ''' summaries and absences that are read. DataDe and DataAte bound every dated query.
        ''' OrdenarPorProcesso chooses the row order of each returned table.
        ''' </summary>
        Public Function ImprimirMapa116(ByVal IDEscola As Integer, ByVal DataDe As Date, ByVal DataAte As Date, ByVal LTurmas As List(Of Integer), ByVal IDTurmaAtual As Integer, ByVal OrdenarPorProcesso as Boolean) As List(Of DataTable)
            Dim DTs As New List(Of DataTable)
            ' Maps a page number, starting at 1, to that page's subjects, each stored as
            ' "matrixPk#Sigla".
            Dim Dis As New Dictionary(Of Integer, List(Of String))
            Dim countDis As Integer = 1
            Dim LDis As New List(Of String)

            ' The Ordem column is selected because SQL Server requires ORDER BY items to appear in
            ' the select list when DISTINCT is used. The ordering makes the pages follow
            ' curriculum order. Only offers with a positive workload are included.
            Dim DTDis As DataSet = (From md In DB.Select(DB.QueryAlias("DISTINCT " & MatrizCurricular.Columns.Pk_MatrizCurricular), Disciplina.Columns.Sigla, MatrizCurricular.OrdemColumn.QualifiedName) _
                                    .From(OfertaCurricular.Schema) _
                                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                    .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                    .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurmaAtual) _
                                    .And(MatrizCurricular.Columns.Fk_Disciplina).IsNotEqualTo(323) _
                                    .And(OfertaCurricular.CargaHorariaColumn.QualifiedName).IsGreaterThan(0) _
                                    .OrderAsc(MatrizCurricular.OrdemColumn.QualifiedName)
                                   ).ExecuteDataSet()

            ' Text after a second "#" in a Sigla would be dropped when the value is split again
            ' inside the page loop.
            For Each dr As DataRow In DTDis.Tables(0).Rows
                Dim val As String = dr.Try("Pk_MatrizCurricular", "0") & "#" & dr.Try("Sigla", "")
                ' The check runs before the add, so a page is closed only when a twelfth subject
                ' arrives. For example, 25 subjects give pages of 11, 11 and 3.
                If LDis.Count = 11 Then
                    Dim LAuxDis As List(Of String) = LDis.ToList
                    Dis.Add(countDis, LAuxDis)
                    LDis = New List(Of String)
                    countDis += 1
                End If
                LDis.Add(val)
            Next

            ' When the class has no subjects, one empty page is still created, so students and
            ' their global totals still get a table.
            If Dis.Count = 0 OrElse LDis.Count > 0 Then
                Dis.Add(countDis, LDis)
            End If

            ' With 3 student columns plus 11 subjects of 5 columns each, a full page reaches
            ' column 58, so its 11th subject sits in the _Total columns. An extra empty page, for
            ' example with 11 or 22 subjects, stops the GLOBAL totals, which go only on the last
            ' page, from overwriting that subject.
            If LDis.Count = 11 Then
                Dis.Add(countDis + 1, New List(Of String))
            End If

            ' The student list comes from the current class only, even when LTurmas covers more
            ' classes.
            Dim LAlunos As List(Of DTOListaAlunosDirectorTurma) = ServicoTurma.DaListaAlunosTurma(IDTurmaAtual)
            Dim LAlunosFKAluno As List(Of Integer) = (From la In LAlunos Select la.FK_Aluno).Distinct.ToList

            ' A -1 gives the recovery query's IN list one value when the class has no students.
            If LAlunosFKAluno.Count = 0 Then
                LAlunosFKAluno.Add(-1)
            End If

            ' Each row gives a student's situation date for one subject in one class, excluding
            ' situation 1. Lessons dated after that date are left out of that subject's count. The
            ' class column is read later under the name FK_Turma.
            Dim DSCCAluno As DataSet = (From md In DB.Select(LinhaMatricula.Columns.Fk_SituacaoMatricula,
                                        Matricula.Columns.Fk_Aluno,
                                        MatrizCurricular.Columns.Pk_MatrizCurricular,
                                        LinhaMatricula.Columns.DataSituacao,
                                        SituacaoMatricula.Columns.Abreviatura,
                                        OfertaCurricular.Fk_TurmaColumn.QualifiedName
                                       ) _
                                    .From(OfertaCurricular.Schema) _
                                    .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                    .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                    .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                                    .InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn) _
                                    .Where(OfertaCurricular.Columns.Fk_Turma).In(LTurmas) _
                                    .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(1)
                                   ).ExecuteDataSet()

            Dim SQL As String = ""

            ' First half of the union: counts summaries linked through modules, limited to
            ' summaries whose Fk_OfertaTurno is 0. Tempos is the number of summaries in each
            ' subject, student, date and class group.
            SQL = "SELECT COUNT(" & ProfessorSumario.Pk_ProfessorSumarioColumn.QualifiedName & ") AS Tempos, " _
                & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & ", " _
                & Matricula.Fk_AlunoColumn.QualifiedName & ", " _
                & ProfessorSumario.DataSumarioColumn.QualifiedName & ", " _
                & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " "

            SQL &= "FROM " & Tables.OfertaCurricular & " INNER JOIN " _
                & "" & Tables.DistribuicaoModulo & " ON " _
                & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " = " & DistribuicaoModulo.Fk_OfertaCurricularColumn.QualifiedName & " INNER JOIN " _
                & "" & Tables.DistribuicaoCurricular & " ON " _
                & OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & " = " & DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " INNER JOIN " _
                & "" & Tables.ProfessorSumario & " ON " _
                & DistribuicaoModulo.Pk_DistribuicaoModuloColumn.QualifiedName & " = " & ProfessorSumario.Fk_DistribuicaoModuloColumn.QualifiedName & " INNER JOIN " _
                & "" & Tables.LinhaMatriculaModulo & " ON " _
                & DistribuicaoModulo.Pk_DistribuicaoModuloColumn.QualifiedName & " = " & LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn.QualifiedName & " INNER JOIN " _
                & "" & Tables.LinhaMatricula & " ON " _
                & LinhaMatriculaModulo.Fk_LinhaMatriculaColumn.QualifiedName & " = " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " INNER JOIN " _
                & "" & Tables.Matricula & " ON " _
                & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " = " & Matricula.Pk_MatriculaColumn.QualifiedName & " "

            ' The date bounds use .Date, so any time of day in DataDe or DataAte is dropped before
            ' the range is built.
            SQL &= "WHERE (" & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " IN " & UtilService.BuildIN(LTurmas, "") & ") AND (" _
                & UtilService.SQLIsBetween(ProfessorSumario.Columns.DataSumario, DataDe.Date, DataAte.Date) & ") AND (" _
                & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " = 0) "

            SQL &= "GROUP BY " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & ", " _
                & Matricula.Fk_AlunoColumn.QualifiedName & ", " _
                & ProfessorSumario.DataSumarioColumn.QualifiedName & ", " _
                & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " "

            ' UNION ALL: a row that comes out identical from both halves (same count, subject,
            ' student, date and class) is kept from each half, so all those lessons are counted.
            SQL &= "UNION ALL "

            ' Second half: counts summaries tied to a turn offering. A summary matches a student
            ' when its turn equals the student's enrolment-line turn and its class equals the
            ' offer's class.
            SQL &= "SELECT COUNT(" & ProfessorSumario.Pk_ProfessorSumarioColumn.QualifiedName & ") AS Tempos, " _
                & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & ", " _
                & Matricula.Fk_AlunoColumn.QualifiedName & ", " _
                & ProfessorSumario.DataSumarioColumn.QualifiedName & ", " _
                & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " "

            ' The nested joins resolve inside-out. The first ON links the offer to its
            ' distribution, the next links the turn to the offer, then the enrolment line to the
            ' turn, and the last links the summary to that whole block.
            SQL &= "FROM " & Tables.ProfessorSumario & " INNER JOIN "

            SQL &= "" & Tables.LinhaMatricula & " INNER JOIN "

            SQL &= "" & Tables.Matricula & " ON " _
                & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " = " & Matricula.Pk_MatriculaColumn.QualifiedName & " INNER JOIN "

            SQL &= "" & Tables.OfertaTurno & " INNER JOIN "

            SQL &= "" & Tables.OfertaCurricular & " INNER JOIN " _
                & "" & Tables.DistribuicaoCurricular & " ON " _
                & OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & " = " & DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " ON " _
                & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " ON " _
                & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " ON " _
                & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " AND " _
                & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " = " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " "

            SQL &= "WHERE (" & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " IN " & UtilService.BuildIN(LTurmas, "") & ") AND (" _
                & UtilService.SQLIsBetween(ProfessorSumario.Columns.DataSumario, DataDe.Date, DataAte.Date) & ") "

            SQL &= "GROUP BY " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & ", " _
                & Matricula.Fk_AlunoColumn.QualifiedName & ", " _
                & ProfessorSumario.DataSumarioColumn.QualifiedName & ", " _
                & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " "

            ' Both halves select the same five columns in the same order, which the union
            ' requires.
            Dim DSSumarios As DataSet = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)

            ' Only classes that have at least one summary in the range are visited by the lesson
            ' loops below. A class with no summaries adds no lessons.
            Dim LTurmasSumario As List(Of Integer) = DSSumarios.Tables(0).Distinct("FK_Turma").ToList
            ' Only absence types 1, 3 and 4 are counted.
            Dim LTiposFaltaContaComEsquecimento As New List(Of Integer) From {1, 3, 4}

            ' Absences are counted as TempoTipoFalta rows per subject and student, filtered by
            ' DataFalta. There is no date or class grouping, so there is one row per subject and
            ' student.
            SQL = "SELECT " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & ", COUNT(" _
                & TempoTipoFaltum.Pk_TempoTipoFaltaColumn.QualifiedName & ") AS Faltas, " _
                & Matricula.Fk_AlunoColumn.QualifiedName & " "

            SQL &= "FROM " & Tables.LinhaMatriculaFaltum & " INNER JOIN "

            SQL &= "" & Tables.LinhaMatricula & " ON " _
                & LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName & " = " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " INNER JOIN "

            SQL &= "" & Tables.Matricula & " ON " _
                & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " = " & Matricula.Pk_MatriculaColumn.QualifiedName & " INNER JOIN "

            SQL &= "" & Tables.TempoTipoFaltum & " ON " _
                & LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn.QualifiedName & " = " & TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn.QualifiedName & " INNER JOIN "

            SQL &= "" & Tables.OfertaTurno & " ON " _
                & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " INNER JOIN "

            SQL &= "" & Tables.OfertaCurricular & " INNER JOIN " _
                & "" & Tables.DistribuicaoCurricular & " ON " _
                & OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & " = " & DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " ON " _
                & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " "

            SQL &= "WHERE (" & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " IN " & UtilService.BuildIN(LTurmas, "") & ") AND (" _
                & TempoTipoFaltum.Fk_TipoFaltaColumn.QualifiedName & " IN " & UtilService.BuildIN(LTiposFaltaContaComEsquecimento, "") & ") AND (" _
                & UtilService.SQLIsBetween(LinhaMatriculaFaltum.Columns.DataFalta, DataDe.Date, DataAte.Date) & ") "

            SQL &= "GROUP BY " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & ", " _
                & Matricula.Fk_AlunoColumn.QualifiedName & " "

            Dim DSFaltasF As DataSet = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)

            ' Recovered absences are the summed justified (TJ) and unjustified (TI) values from
            ' corrective measures and from recovery tests. They are restricted to the current
            ' class's students rather than to LTurmas.
            SQL = "SELECT " & Matricula.Fk_AlunoColumn.QualifiedName & ", " _
                & EstatutoAlunoMedidasCorrectiva.Fk_MatrizCurricularColumn.QualifiedName & ", SUM(" _
                & EstatutoAlunoMedidasCorrectiva.FaltasJustificadasRecuperaColumn.QualifiedName & ") AS TJ, SUM(" _
                & EstatutoAlunoMedidasCorrectiva.FaltasInJustificadasRecuperaColumn.QualifiedName & ") AS TI "

            SQL &= "FROM " & Tables.Matricula & " INNER JOIN " _
                & "" & Tables.EstatutoAlunoMedidasCorrectiva & " ON " _
                & Matricula.Pk_MatriculaColumn.QualifiedName & " = " & EstatutoAlunoMedidasCorrectiva.Fk_MatriculaColumn.QualifiedName & " "

            SQL &= "WHERE (" _
                & Matricula.Fk_AlunoColumn.QualifiedName & " IN " & UtilService.BuildIN(LAlunosFKAluno, "") & ") AND (" _
                & UtilService.SQLIsBetween(EstatutoAlunoMedidasCorrectiva.Columns.Data, DataDe.Date, DataAte.Date) & ") "

            SQL &= "GROUP BY " & Matricula.Fk_AlunoColumn.QualifiedName & ", " _
                & EstatutoAlunoMedidasCorrectiva.Fk_MatrizCurricularColumn.QualifiedName & " "

            ' UNION ALL keeps every row here as well. If both tables give the same student,
            ' subject, TJ and TI, both rows are added to the recovered total.
            SQL &= "UNION ALL "

            SQL &= "SELECT " & Matricula.Fk_AlunoColumn.QualifiedName & ", " _
                & EstatutoAlunoProvasRecuperacao.Fk_MatrizCurricularColumn.QualifiedName & ", SUM(" _
                & EstatutoAlunoProvasRecuperacao.FaltasJustificadasRecuperaColumn.QualifiedName & ") AS TJ, SUM(" _
                & EstatutoAlunoProvasRecuperacao.FaltasInJustificadasRecuperaColumn.QualifiedName & ") AS TI "

            SQL &= "FROM " & Tables.Matricula & " INNER JOIN " _
                & "" & Tables.EstatutoAlunoProvasRecuperacao & " ON " _
                & Matricula.Pk_MatriculaColumn.QualifiedName & " = " & EstatutoAlunoProvasRecuperacao.Fk_MatriculaColumn.QualifiedName & " "

            SQL &= "WHERE (" _
                & Matricula.Fk_AlunoColumn.QualifiedName & " IN " & UtilService.BuildIN(LAlunosFKAluno, "") & ") AND (" _
                & UtilService.SQLIsBetween(EstatutoAlunoProvasRecuperacao.Columns.Data, DataDe.Date, DataAte.Date) & ") "

            SQL &= "GROUP BY " & Matricula.Fk_AlunoColumn.QualifiedName & ", " _
                & EstatutoAlunoProvasRecuperacao.Fk_MatrizCurricularColumn.QualifiedName & " "

            Dim DSQNFaltas As DataSet = ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQL)
            ' Counts the pages already built so that the last one can be detected for the global
            ' totals.
            Dim ic As Integer = 0

            For Each keyDis As Integer In Dis.Keys
                ic += 1
                Dim DTDadosAlunos As New DataTable
                DTDadosAlunos.Columns.Add("FKAluno", GetType(Integer))
                DTDadosAlunos.Columns.Add("Processo", GetType(Integer))
                DTDadosAlunos.Columns.Add("Nome", GetType(String))

                ' Ten subject groups plus a _Total group of the same five-column shape. This is
                ' why an 11th subject fits positionally into the total columns.
                For i As Integer = 1 To 10
                    DTDadosAlunos.Columns.Add("NomeDisciplina" & i, GetType(String))
                    DTDadosAlunos.Columns.Add("TLecionados_Disc" & i, GetType(Integer))
                    DTDadosAlunos.Columns.Add("TFaltas_Disc" & i, GetType(Integer))
                    DTDadosAlunos.Columns.Add("TRecuperados_Disc" & i, GetType(Integer))
                    DTDadosAlunos.Columns.Add("PercentagemFaltas_Disc" & i, GetType(Integer))
                Next

                DTDadosAlunos.Columns.Add("NomeDisciplina_Total", GetType(String))
                DTDadosAlunos.Columns.Add("TLecionados_Total", GetType(Integer))
                DTDadosAlunos.Columns.Add("TFaltas_Total", GetType(Integer))
                DTDadosAlunos.Columns.Add("TRecuperados_Total", GetType(Integer))
                DTDadosAlunos.Columns.Add("PercentagemFaltas_Total", GetType(Integer))
                DTDadosAlunos.AcceptChanges()

                ' Each student row is built as a list in column order: FKAluno, Processo and Nome,
                ' then five values per subject.
                For Each dtoAluno As DTOListaAlunosDirectorTurma In LAlunos
                    Dim LDisciplinas = Dis.Item(keyDis)
                    Dim LAlunosDis As New List(Of String)
                    LAlunosDis.Add(dtoAluno.FK_Aluno)
                    LAlunosDis.Add(dtoAluno.Processo)
                    LAlunosDis.Add(dtoAluno.NomeAluno)
                    For ico As Integer = 0 To LDisciplinas.Count - 1
                        ' Reverses the "matrixPk#Sigla" encoding made when the pages were filled.
                        Dim valSplit As String() = Split(LDisciplinas.Item(ico), "#")
                        Dim FKMatrizCurricular As Integer = valSplit(0)
                        Dim siglaDis As String = valSplit(1)
                        Dim totalLecionados As Integer = 0
                        Dim totalFaltas As Integer = 0
                        Dim totalRecuperados As Integer = 0
                        Dim percentagemFaltas As Integer = 0

                        For ic_t As Integer = 0 To LTurmasSumario.Count - 1
                            ' If the student has situation rows for this class and subject,
                            ' lessons are cut off at each row's date. For example, with a
                            ' situation date of 15 March, a summary row on 10 March with Tempos 2
                            ' counts and one on 20 March with Tempos 3 does not, giving 2. Each
                            ' matching situation row adds its own qualifying lessons.
                            If DSCCAluno.Tables(0).Select("Fk_Aluno = " & dtoAluno.FK_Aluno & " AND FK_Turma = " & LTurmasSumario.Item(ic_t) & " AND Pk_MatrizCurricular = " & FKMatrizCurricular & "").Length <> 0 Then
                                Dim DRCCAluno = DSCCAluno.Tables(0).Select("Fk_Aluno = " & dtoAluno.FK_Aluno & " AND FK_Turma = " & LTurmasSumario.Item(ic_t) & " AND Pk_MatrizCurricular = " & FKMatrizCurricular & "")
                                For Each DR As DataRow In DRCCAluno
                                    Dim DataSituacao As Date = DR.Try("DataSituacao", New Date(1900, 1, 1))
                                    Dim DRsSumario = DSSumarios.Tables(0).Select("Fk_MatrizCurricular =  " & FKMatrizCurricular & " AND FK_Turma = " & DR.Try("FK_Turma", 0) & " AND FK_Aluno = " & dtoAluno.FK_Aluno & "")
                                    For Each drSumario As DataRow In DRsSumario
                                        Dim DataSumario As Date = drSumario.Try("DataSumario", New Date(1900, 1, 1))
                                        ' Lessons on the situation date itself are still counted;
                                        ' only later dates are skipped.
                                        If DataSumario.Date > DataSituacao.Date Then
                                            Continue For
                                        End If
                                        totalLecionados += drSumario.Try("Tempos", 0)
                                    Next
                                Next
                            Else
                                ' With no situation row, every lesson of the subject in that class
                                ' is counted.
                                Dim DRsSumario = DSSumarios.Tables(0).Select("Fk_MatrizCurricular =  " & FKMatrizCurricular & " AND FK_Turma = " & LTurmasSumario.Item(ic_t) & " AND FK_Aluno = " & dtoAluno.FK_Aluno & "")
                                For Each drSumario As DataRow In DRsSumario
                                    totalLecionados += drSumario.Try("Tempos", 0)
                                Next
                            End If
                        Next

                        ' Absences are not split by class, so they cover every class in LTurmas.
                        Dim DRsFaltasF = DSFaltasF.Tables(0).Select("Fk_MatrizCurricular =  " & FKMatrizCurricular & " AND FK_Aluno = " & dtoAluno.FK_Aluno & " ")
                        For Each dr As DataRow In DRsFaltasF
                            totalFaltas += dr.Try("Faltas", 0)
                        Next

                        ' Both halves of the recovery union add their TJ and TI to the same total.
                        Dim DRsQNFaltas = DSQNFaltas.Tables(0).Select("Fk_MatrizCurricular =  " & FKMatrizCurricular & " AND FK_Aluno = " & dtoAluno.FK_Aluno & " ")
                        For Each dr As DataRow In DRsQNFaltas
                            totalRecuperados += dr.Try("TJ", 0) + dr.Try("TI", 0)
                        Next

                        ' Net absences are absences minus recoveries. Zero lessons, or recoveries
                        ' at or above absences, leave the percentage at 0, which also avoids a
                        ' division by zero. Example: 6 absences, 2 recovered and 40 lessons give
                        ' 4/40×100 = 10.
                        If totalLecionados > 0 AndAlso (totalFaltas - totalRecuperados) > 0 Then
                            ' Assigning the Double to an Integer rounds to the nearest whole
                            ' number, with halves going to even: 12.5 becomes 12 and 7.5 becomes
                            ' 8.
                            percentagemFaltas = (CDbl(totalFaltas - totalRecuperados) / CDbl(totalLecionados)) * 100
                        End If


                        LAlunosDis.Add(siglaDis)
                        LAlunosDis.Add(totalLecionados)
                        LAlunosDis.Add(totalFaltas)
                        LAlunosDis.Add(totalRecuperados)
                        LAlunosDis.Add(percentagemFaltas)
                    Next

                    ' Fills the remaining subject groups up to 58 values. A student row with 2
                    ' subjects has 13 values, so the loop runs from 14 to 54 in steps of 5, which
                    ' is 9 groups, reaching 58. The empty string lands in the name columns and "0"
                    ' in the numeric ones.
                    For ic_i As Integer = LAlunosDis.Count + 1 To 58 Step 5
                        LAlunosDis.Add("")
                        LAlunosDis.Add("0")
                        LAlunosDis.Add("0")
                        LAlunosDis.Add("0")
                        LAlunosDis.Add("0")
                    Next

                    ' The values are strings. Rows.Add places them by position and the DataTable
                    ' converts them to each column's type.
                    DTDadosAlunos.Rows.Add(LAlunosDis.ToArray)
                Next

                ' Global totals are computed only for the last page built.
                If ic = Dis.Count Then
                    For Each dr As DataRow In DTDadosAlunos.Rows
                        Dim fka As Integer = dr.Try("FKAluno", 0)
                        Dim totalLecionados As Integer = 0
                        Dim totalFaltas As Integer = 0
                        Dim totalRecuperados As Integer = 0
                        Dim percentagemFaltas As Integer = 0

                        ' Global lessons cover every subject that has summaries in the class, not
                        ' only the subjects listed on the pages.
                        For ic_t As Integer = 0 To LTurmasSumario.Count - 1
                            If DSCCAluno.Tables(0).Select("Fk_Aluno = " & fka & " AND FK_Turma = " & LTurmasSumario.Item(ic_t) & "").Length <> 0 Then
                                Dim FKMatrizesCurriculatresDisciplina_t = New List(Of Integer)
                                Dim DRCCAluno = DSCCAluno.Tables(0).Select("Fk_Aluno = " & fka & " AND FK_Turma = " & LTurmasSumario.Item(ic_t) & "")

                                For Each dra As DataRow In DRCCAluno
                                    Dim DataSitucacao As Date = dra.Try("DataSituacao", New Date(1900, 1, 1))
                                    Dim DRsSumario = DSSumarios.Tables(0).Select("FK_MatrizCurricular = " & dra.Try("Pk_MatrizCurricular", 0) & " AND FK_Turma = " & dra.Try("FK_Turma", 0) & " AND FK_Aluno = " & fka & "")
                                    For Each drSumario As DataRow In DRsSumario
                                        ' A subject is recorded only when it has summary rows, and
                                        ' once per summary row, so the list can hold repeats.
                                        FKMatrizesCurriculatresDisciplina_t.Add(dra.Try("Pk_MatrizCurricular", 0))
                                        Dim DataSumario As Date = drSumario.Try("DataSumario", New Date(1900, 1, 1))
                                        If DataSumario.Date > DataSitucacao.Date Then
                                            Continue For
                                        End If
                                        totalLecionados += drSumario.Try("Tempos", 0)
                                    Next
                                Next

                                ' Subjects of this class that have summaries but no situation row
                                ' for the student are counted in full, with no date cut-off.
                                Dim DRsSumarioOutrasDisciplinas = DSSumarios.Tables(0).Select("FK_Aluno = " & fka & " AND FK_MatrizCurricular NOT IN " & UtilService.BuildIN(FKMatrizesCurriculatresDisciplina_t, "") & " AND FK_Turma = " & LTurmasSumario.Item(ic_t) & "")
                                For Each drSumarioOutra As DataRow In DRsSumarioOutrasDisciplinas
                                    totalLecionados += drSumarioOutra.Try("Tempos", 0)
                                Next
                            Else
                                ' With no situation rows in the class, all of the student's
                                ' lessons there are counted.
                                Dim DRsSumario = DSSumarios.Tables(0).Select("FK_Aluno = " & fka & " AND FK_Turma = " & LTurmasSumario.Item(ic_t))
                                For Each drSumario As DataRow In DRsSumario
                                    totalLecionados += drSumario.Try("Tempos", 0)
                                Next
                            End If
                        Next

                        ' Global absences and recoveries take every subject row for the student,
                        ' including subjects that appear on no page.
                        Dim DRsFFaltas As DataRow() = DSFaltasF.Tables(0).Select("FK_Aluno = " & fka & " ")

                        For Each drFalta As DataRow In DRsFFaltas
                            totalFaltas += drFalta.Try("Faltas", 0)
                        Next

                        Dim DRsQNFaltas As DataRow() = DSQNFaltas.Tables(0).Select("FK_Aluno = " & fka & " ")


                        For Each drQNFalta As DataRow In DRsQNFaltas
                            totalRecuperados += drQNFalta.Try("TJ", 0) + drQNFalta.Try("TI", 0)
                        Next

                        If totalLecionados > 0 AndAlso (totalFaltas - totalRecuperados) > 0 Then
                            percentagemFaltas = (CDbl(totalFaltas - totalRecuperados) / CDbl(totalLecionados)) * 100
                        End If

                        ' On the last page these columns hold the student's totals, which is why a
                        ' full final page is avoided when the pages are filled.
                        dr("NomeDisciplina_Total") = "GLOBAL"
                        dr("TLecionados_Total") = totalLecionados
                        dr("TFaltas_Total") = totalFaltas
                        dr("TRecuperados_Total") = totalRecuperados
                        dr("PercentagemFaltas_Total") = percentagemFaltas
                        dr.AcceptChanges()

                    Next
                End If

                ' Each page is returned sorted by Processo when OrdenarPorProcesso is set,
                ' otherwise by Nome.
                DTs.Add(If(OrdenarPorProcesso, DTDadosAlunos.Sort("Processo").ToTable, DTDadosAlunos.Sort("Nome").ToTable))
            Next

            Return DTs

        End Function

    End Class
End Namespace
