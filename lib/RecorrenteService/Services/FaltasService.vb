Imports InovarRecorrenteDAL.DAL
Imports RecorrenteService.DALDTOs
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace Services
    Public Class FaltasService

        ''' <summary>
        ''' One entry per subject line of the enrolment in the class (lines in situation 5 left out), in
        ''' curricular order, with the absences up to and including Dia by type (1 FI, 2 FM, 3 FD, 4 FJ),
        ''' the offer's limits and the absences recovered. With TotalFaltasPorAnoLectivo the count runs
        ''' from the start of the school year on the enrolment's line; otherwise it runs over the
        ''' student's lines of the subject in every class of the same course offer.
        ''' </summary>
        Public Function PreencheFaltasAlunoTurma(ByVal Dia As Date, ByVal IDAluno As Integer, ByVal IDMatricula As Integer, ByVal IDTurma As Integer, ByVal Ano As Integer, ByVal TotalFaltasPorAnoLectivo As Boolean) As List(Of DTOFaltasAlunoDirectorTurma)
            Dim Lista As New List(Of DTOFaltasAlunoDirectorTurma)

            ' The lines are ordered by the matrix's Ordem, which fixes the order of the returned
            ' entries. The outer join on situation keeps a line whose situation row is missing,
            ' with an abbreviation of "".
            Dim dtLinhas As DataTable = DB.Select(LinhaMatricula.Pk_LinhaMatriculaColumn, MatrizCurricular.Pk_MatrizCurricularColumn, Disciplina.Pk_DisciplinaColumn,
                                                  Disciplina.NomeExtensoColumn, SituacaoMatricula.AbreviaturaColumn,
                                                  OfertaCurricular.NumMaximoFaltasColumn, OfertaCurricular.NumMaxFaltInjustificadasColumn) _
                .From(LinhaMatricula.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .LeftOuterJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn) _
                .Where(LinhaMatricula.Fk_MatriculaColumn).IsEqualTo(IDMatricula) _
                .And(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(IDTurma) _
                .And(LinhaMatricula.Fk_SituacaoMatriculaColumn).IsNotEqualTo(5) _
                .OrderAsc(MatrizCurricular.OrdemColumn.QualifiedName) _
                .ExecuteDataSet().Tables(0)

            ' For each line of the enrolment, the lines whose absences count, and the enrolments whose
            ' recoveries count.
            Dim LinhasContadas As New Dictionary(Of Integer, List(Of Integer))
            ' Starts with the enrolment alone. The course branch widens it to every enrolment of
            ' the student in the course offer.
            Dim Matriculas As New List(Of Integer) From {IDMatricula}
            ' Stays Nothing unless counting by school year and that year has a term 1 start. With
            ' no lower bound, absences are counted from the earliest one recorded.
            Dim Inicio As Date? = Nothing
            For Each dr As DataRow In dtLinhas.Rows
                ' By default each line counts only its own absences.
                LinhasContadas(dr.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0)) = New List(Of Integer) From {dr.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0)}
            Next
            If TotalFaltasPorAnoLectivo Then
                ' The school year is looked up by its Ano column, and its term 1 start becomes the
                ' lower bound.
                Dim AnoLectivoTurma As New AnoLectivo(AnoLectivo.Columns.Ano, Ano)
                If AnoLectivoTurma.P1DataInicioHasValue Then Inicio = AnoLectivoTurma.P1DataInicio.Date
            Else
                Dim dtCurso As DataTable = DaLinhasCursoAluno(IDAluno, IDTurma)
                For Each dr As DataRow In dtLinhas.Rows
                    Dim Linhas As List(Of Integer) = LinhasContadas(dr.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0))
                    For Each r As DataRow In dtCurso.Rows
                        Dim IDLinha As Integer = r.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0)
                        If r.Try(MatrizCurricular.Columns.Fk_Disciplina, 0) = dr.Try(Disciplina.Columns.Pk_Disciplina, 0) AndAlso Not Linhas.Contains(IDLinha) Then Linhas.Add(IDLinha)
                    Next
                Next
                ' Union removes duplicates, so each enrolment key appears once.
                Matriculas = dtCurso.Distinct(LinhaMatricula.Columns.Fk_Matricula).Union(Matriculas).ToList()
            End If

            ' Produces one row per line and absence type, counting lesson-time rows, so missing
            ' three lesson times on one day counts 3. The bound "before the next day" includes
            ' every absence on Dia whatever its time of day.
            Dim sqlFaltas As SqlQuery = DB.Select(New Aggregate(LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy),
                                                  New Aggregate(TempoTipoFaltum.Fk_TipoFaltaColumn, "IDTipoFalta", AggregateFunction.GroupBy),
                                                  New Aggregate(TempoTipoFaltum.Pk_TempoTipoFaltaColumn, "Total", AggregateFunction.Count)) _
                .From(LinhaMatriculaFaltum.Schema) _
                .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                .Where(LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn).In(LinhasContadas.Values.SelectMany(Function(l) l).Distinct().ToList()) _
                .And(LinhaMatriculaFaltum.DataFaltaColumn).IsLessThan(Dia.Date.AddDays(1))
            ' The term 1 start is an inclusive lower bound.
            If Inicio.HasValue Then sqlFaltas.And(LinhaMatriculaFaltum.DataFaltaColumn).IsGreaterThanOrEqualTo(Inicio.Value)

            Dim Contagem As New Dictionary(Of String, Integer)
            For Each f As DataRow In sqlFaltas.ExecuteDataSet().Tables(0).Rows
                Contagem(f.Try("IDLinhaMatricula", 0) & "#" & f.Try("IDTipoFalta", 0)) = f.Try("Total", 0)
            Next

            For Each dr As DataRow In dtLinhas.Rows
                Dim IDDisciplina As Integer = dr.Try(Disciplina.Columns.Pk_Disciplina, 0)
                Dim Linhas As List(Of Integer) = LinhasContadas(dr.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0))
                ' Total(t) adds the type-t counts of every line counted for this row, and a
                ' missing key adds 0. With lines {10, 25}, "10#1" = 3 and "25#1" = 2, Total(1) is
                ' 5.
                Dim Total = Function(Tipo As Integer) Linhas.Sum(Function(l) Contagem.Try(l & "#" & Tipo, 0))
                ' Recoveries are matched by matrix line, not by subject. Another enrolment's
                ' recoveries count only when they are recorded against this same matrix line.
                Dim IDMatriz As Integer = dr.Try(MatrizCurricular.Columns.Pk_MatrizCurricular, 0)

                ' The type order here (1, 4, 3, 2) maps to FaltaI, FaltaJ, FaltaD and FaltaM. Each
                ' line runs two recovery sums, and each sum makes two queries.
                Lista.Add(New DTOFaltasAlunoDirectorTurma(dr.Try(Disciplina.Columns.NomeExtenso, ""), dr.Try(SituacaoMatricula.Columns.Abreviatura, ""),
                                                          Total(1), Total(4), Total(3), Total(2),
                                                          dr.Try(OfertaCurricular.Columns.NumMaxFaltInjustificadas, 0), dr.Try(OfertaCurricular.Columns.NumMaximoFaltas, 0),
                                                          DaTotalFaltasRecupera(Matriculas, IDMatriz, True), DaTotalFaltasRecupera(Matriculas, IDMatriz, False), IDDisciplina))
            Next

            Return Lista
        End Function

        ''' <summary>
        ''' Each absence of the enrolment in the subject, newest day first and lesson times in order.
        ''' With SoFaltasdoAnoLectivo the enrolment's lines between DataInicio and DataFim; otherwise the
        ''' student's lines of the subject in every class of the same course offer, up to DataFim.
        ''' </summary>
        Public Function DaListaFaltasAlunoDisciplinaDiscriminado(ByVal IDMatricula As Integer, ByVal IDDisciplina As Integer, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal SoFaltasdoAnoLectivo As Boolean) As List(Of DTOFaltasAlunoDisciplinaDiscriminado)
            Dim ListaDTO As New List(Of DTOFaltasAlunoDisciplinaDiscriminado)
            Dim Linhas As List(Of Integer)

            If SoFaltasdoAnoLectivo Then
                ' Only the enrolment's own lines of the subject, each line key appearing once.
                Linhas = DB.Select(LinhaMatricula.Pk_LinhaMatriculaColumn).From(LinhaMatricula.Schema) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .Where(LinhaMatricula.Fk_MatriculaColumn).IsEqualTo(IDMatricula) _
                    .And(MatrizCurricular.Fk_DisciplinaColumn).IsEqualTo(IDDisciplina) _
                    .ExecuteDataSet().Tables(0).Distinct(LinhaMatricula.Columns.Pk_LinhaMatricula)
            Else
                ' The student comes from the enrolment and the class from TurmaService, so both
                ' branches use the same course-offer rule as PreencheFaltasAlunoTurma.
                Dim dtCurso As DataTable = DaLinhasCursoAluno(New Matricula(IDMatricula).Fk_Aluno, New TurmaService().DaIDTurmaPelaMatricula(IDMatricula))
                Linhas = (From r As DataRow In dtCurso.Rows Where r.Try(MatrizCurricular.Columns.Fk_Disciplina, 0) = IDDisciplina
                          Select r.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0)).Distinct().ToList()
            End If

            ' Returns one row per missed lesson time. The outer join keeps an absence whose type
            ' row is missing, and its letter becomes "".
            Dim sql As SqlQuery = DB.Select(LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.DataFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn,
                                            TempoTipoFaltum.TempoColumn, TipoFaltum.LetraColumn) _
                .From(LinhaMatriculaFaltum.Schema) _
                .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                .LeftOuterJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                .Where(LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn).In(Linhas) _
                .And(LinhaMatriculaFaltum.DataFaltaColumn).IsLessThan(DataFim.Date.AddDays(1))
            ' Only the school-year branch has a lower bound; the course branch lists everything up
            ' to DataFim. Both bounds are inclusive of whole days.
            If SoFaltasdoAnoLectivo Then sql.And(LinhaMatriculaFaltum.DataFaltaColumn).IsGreaterThanOrEqualTo(DataInicio.Date)
            ' The newest day comes first, and lesson times are in ascending order within a day.
            sql.OrderDesc(LinhaMatriculaFaltum.DataFaltaColumn.QualifiedName).OrderAsc(TempoTipoFaltum.TempoColumn.QualifiedName)

            For Each RowAux As DataRow In sql.ExecuteDataSet().Tables(0).Rows
                ' A null date becomes Date.MinValue, and the date text follows the current
                ' culture's short date format.
                ListaDTO.Add(New DTOFaltasAlunoDisciplinaDiscriminado(RowAux.Try(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, 0),
                                                                      RowAux.Try(LinhaMatriculaFaltum.Columns.DataFalta, Date.MinValue).ToShortDateString(),
                                                                      RowAux.Try(TempoTipoFaltum.Columns.Fk_TipoFalta, 0), RowAux.Try(TipoFaltum.Columns.Letra, ""),
                                                                      CStr(RowAux.Try(TempoTipoFaltum.Columns.Tempo, 0))))
            Next

            Return ListaDTO
        End Function

        ''' <summary>
        ''' The student's lines (PK_LinhaMatricula, FK_Matricula, FK_Disciplina) in every class of the
        ''' class's course offer (NumeroOfertaCurso; the class alone when it has none), lines in situation
        ''' 5 left out.
        ''' </summary>
        Private Function DaLinhasCursoAluno(ByVal IDAluno As Integer, ByVal IDTurma As Integer) As DataTable
            ' The class is loaded only to read NumeroOfertaCurso.
            Dim tt As New Turma(IDTurma)
            Dim sql As SqlQuery = DB.Select(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatricula.Fk_MatriculaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .From(Turma.Schema) _
                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .Where(Matricula.Fk_AlunoColumn).IsEqualTo(IDAluno) _
                .And(LinhaMatricula.Fk_SituacaoMatriculaColumn).IsNotEqualTo(5)
            ' Classes that share NumeroOfertaCurso are treated as one course offer. Without that
            ' value, only the given class is searched.
            If tt.NumeroOfertaCursoHasValue Then
                sql.And(Turma.NumeroOfertaCursoColumn).IsEqualTo(tt.NumeroOfertaCurso)
            Else
                sql.And(Turma.Pk_TurmaColumn).IsEqualTo(IDTurma)
            End If
            Return sql.ExecuteDataSet().Tables(0)
        End Function

        ''' <summary>
        ''' The unjustified (or justified) absences recovered by the enrolments in the subject's matrix
        ''' line, from corrective measures and recovery tests together.
        ''' </summary>
        Private Function DaTotalFaltasRecupera(ByVal Matriculas As List(Of Integer), ByVal IDMatriz As Integer, ByVal Injustificadas As Boolean) As Integer
            Dim Total As Integer = 0

            ' Corrective measures and recovery tests are read separately, both restricted to the
            ' listed enrolments and the one matrix line.
            Dim Medidas As DataTable = DB.Select(EstatutoAlunoMedidasCorrectiva.FaltasInJustificadasRecuperaColumn, EstatutoAlunoMedidasCorrectiva.FaltasJustificadasRecuperaColumn) _
                .From(EstatutoAlunoMedidasCorrectiva.Schema) _
                .Where(EstatutoAlunoMedidasCorrectiva.Fk_MatriculaColumn).In(Matriculas) _
                .And(EstatutoAlunoMedidasCorrectiva.Fk_MatrizCurricularColumn).IsEqualTo(IDMatriz) _
                .ExecuteDataSet().Tables(0)
            Dim Provas As DataTable = DB.Select(EstatutoAlunoProvasRecuperacao.FaltasInJustificadasRecuperaColumn, EstatutoAlunoProvasRecuperacao.FaltasJustificadasRecuperaColumn) _
                .From(EstatutoAlunoProvasRecuperacao.Schema) _
                .Where(EstatutoAlunoProvasRecuperacao.Fk_MatriculaColumn).In(Matriculas) _
                .And(EstatutoAlunoProvasRecuperacao.Fk_MatrizCurricularColumn).IsEqualTo(IDMatriz) _
                .ExecuteDataSet().Tables(0)

            ' These names must match the columns selected in both queries, or every row adds 0.
            Dim Coluna As String = If(Injustificadas, "FaltasInJustificadasRecupera", "FaltasJustificadasRecupera")
            ' Rows from both tables are summed together. For example, measures of 2 and 1 and a
            ' test of 3 give 6.
            For Each row As DataRow In Medidas.Rows.Cast(Of DataRow)().Concat(Provas.Rows.Cast(Of DataRow)())
                ' A record without a count adds nothing.
                Total += row.Try(Coluna, 0)
            Next

            Return Total
        End Function

    End Class
End Namespace
