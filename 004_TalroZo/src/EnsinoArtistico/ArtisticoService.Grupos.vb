Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack.Text

Namespace EnsinoArtistico
    Partial Public Class ArtisticoService

        ''' <summary>
        ''' The students of a group lesson (listaAlunos: the timetable's JSON array of student ids) enrolled in the
        ''' subject with the teacher in the school year, one entry each with the class and grade of that enrolment.
        ''' nomeAluno, when given, keeps only the students whose name holds it.
        ''' </summary>
        Public Function DaTurmaDisciplinaAluno(listaAlunos As String, pkDisciplina As Integer, pkProfessor As Integer, anoLectivo As Integer, nomeAluno As String) As List(Of DALDTOs.DTOAlunoDetalhes)
            ' Each early return below yields this same empty list, so callers never get Nothing.
            Dim resultado As New List(Of DALDTOs.DTOAlunoDetalhes)
            If String.IsNullOrWhiteSpace(listaAlunos) Then Return resultado
            ' The timetable stores the students as a JSON array, e.g. "[12,40,7]" becomes the ids
            ' 12, 40 and 7.
            Dim ids As List(Of Integer) = listaAlunos.FromJson(Of List(Of Integer))()
            ' An empty array stops here, before the IN filter below is built with no ids.
            If ids Is Nothing OrElse ids.Count = 0 Then Return resultado

            ' Joins the teacher's shift offers to enrolment lines, classes and the curricular
            ' matrix. It keeps only the listed students with an enrolled status in that subject,
            ' teacher and year. DISTINCT is over student, grade and class, so one student can
            ' still return several rows when the grade or class differs.
            Using dt As DataTable = DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " IDAluno",
                                              LinhaMatricula.Columns.Grau & " Grau",
                                              Turma.Columns.Pk_Turma & " Pk_Turma").
                                    From(OfertaProfessor.Schema).
                                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn).
                                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                    InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                                    InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                                    InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                    Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).
                                    And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor).
                                    And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                    And(Matricula.Columns.Fk_Aluno).In(ids).
                                    And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(EnsinoBasico.UtilService.GetSituacoesMatriculado()).
                                    ExecuteDataSet().Tables(0)
                ' Names are fetched once for all distinct student ids, not once per row.
                Dim nomes As Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(DataTables.Distinct(dt, "IDAluno"))
                Dim vistos As New HashSet(Of Integer)
                For Each ln As DataRow In dt.Rows
                    Dim idAluno As Integer = DataRows.Try(ln, "IDAluno", 0)
                    ' HashSet.Add returns False for an id already seen, so only the first row of
                    ' each student is kept. Any later row with another class or grade is dropped.
                    If Not vistos.Add(idAluno) Then Continue For
                    ' A student with no identity record gets an empty name. With a nomeAluno
                    ' filter that student is then excluded.
                    Dim nome As String = If(nomes.ContainsKey(idAluno), nomes(idAluno).Nome, "")
                    ' The match is a case-insensitive substring, e.g. "sil" keeps "Ana Silva".
                    If Not String.IsNullOrEmpty(nomeAluno) AndAlso nome.IndexOf(nomeAluno, StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                    Dim pkTurma As Integer = DataRows.Try(ln, "Pk_Turma", 0)
                    ' The class is loaded once for each kept row, to get its school year and name.
                    Dim turma As DALDTOs.DTOTurmas = New EnsinoBasico.TurmaService().DaTurma(pkTurma)
                    resultado.Add(New DALDTOs.DTOAlunoDetalhes(idAluno, DataRows.Try(ln, "Grau", 0), pkTurma, nome, 0, turma.AnoEscolar, turma.NomeTurma))
                Next
            End Using
            Return resultado
        End Function

        ''' <summary>
        ''' The joint-lesson summaries of the group's classes and shifts in the subject between the dates, numbered as the
        ''' teachers' summary lists number them (ProfessorServiceNovoLayout).
        ''' </summary>
        Private Function DaSumariosAulasConjuntasGrupo(dataInicio As DateTime, dataTermo As DateTime, pksTurmas As List(Of Integer), pkDisciplina As Integer, pkProf As Integer, pksOfertaTurnos As List(Of Integer), discipconjunta As Boolean) As List(Of DALDTOs.DTOSumarios)
            ' All arguments are passed unchanged, so numbering and filtering follow the
            ' teacher-list service.
            Return New EnsinoBasico.ProfessorServiceNovoLayout().DaSumariosAulasConjuntasDoGrupo(dataInicio, dataTermo, pksTurmas, pkDisciplina, pkProf, pksOfertaTurnos, discipconjunta)
        End Function

    End Class
End Namespace
