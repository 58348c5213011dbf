Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico.Impressao.LivroDePonto

    ''' <summary>A summary of a class's logbook (EB032/EB033): the lesson, its teacher and the students absent from it.</summary>
    Public Class SumarioLivroDePonto
        Public Property DataSumario As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property Disciplina As String
        Public Property Professor As String
        Public Property Turno As String
        Public Property NumeroSumario As Integer
        Public Property Descricao As String
        ''' <summary>The absent students' numbers in the class, and their process numbers.</summary>
        Public Property Faltas As String
        ''' <summary>
        ''' Process numbers in the same order as Faltas's class numbers, with 0 where the student's
        ''' identification was not found: Faltas "3, 12" can pair with "1045, 0".
        ''' </summary>
        Public Property FaltasProcesso As String
        ''' <summary>The lesson was given by its own teacher, not by a substitute.</summary>
        Public Property DaDaPeloProfessorOriginal As Boolean
    End Class

    ''' <summary>
    ''' The lesson summaries of the classes' logbooks (ProfessorSumario of the basic-education database), with the
    ''' absences marked in each lesson (MatriculaFalta of the lesson's shift on its day and start hour).
    ''' </summary>
    Public Class SumariosBase

        ''' <summary>The class's summaries of the subject between the dates, the substitutions' included (the subject replaced), by date and hour.</summary>
        Public Function SumariosEscritosOuDeSubtituicaoDoProfessor(inicio As Date, fim As Date, idDisciplina As Integer, idTurma As Integer) As List(Of SumarioLivroDePonto)
            ' AndExpression/CloseExpression put the subject test in brackets, so the query is
            ' class AND dates AND (subject OR replaced subject); without the brackets the Or would
            ' bring in the replaced subject's summaries of every class and date.
            Dim q = DB.Select().From(ProfessorSumario.Schema).
                Where(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(idTurma).
                And(ProfessorSumario.DataSumarioColumn).IsBetweenAnd(inicio.Date, fim.Date).
                AndExpression(ProfessorSumario.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).
                Or(ProfessorSumario.Columns.Fk_DisciplinaQueFoiSubstituida).IsEqualTo(idDisciplina).CloseExpression()
            ' Lista sorts the summaries and adds names, shifts and absences.
            Return Lista(q, idTurma)
        End Function

        ''' <summary>The class's summaries between the dates written by the teacher or given in his place, by date and hour.</summary>
        Public Function SumariosEscritosOuAssinadosProfessor(inicio As Date, fim As Date, idTurma As Integer, idProfessor As Integer) As List(Of SumarioLivroDePonto)
            ' The same bracketing: the teacher's own summaries plus those given in his place, only
            ' for this class and these dates.
            Dim q = DB.Select().From(ProfessorSumario.Schema).
                Where(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(idTurma).
                And(ProfessorSumario.DataSumarioColumn).IsBetweenAnd(inicio.Date, fim.Date).
                AndExpression(ProfessorSumario.Columns.Fk_Professor).IsEqualTo(idProfessor).
                Or(ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido).IsEqualTo(idProfessor).CloseExpression()
            Return Lista(q, idTurma)
        End Function

        Private Function Lista(q As SubSonic.SqlQuery, idTurma As Integer) As List(Of SumarioLivroDePonto)
            ' Sorted in memory by date and then by HoraInicio, which is compared as text.
            Dim sumarios = q.ExecuteTypedList(Of ProfessorSumario)().
                OrderBy(Function(s) s.DataSumario).ThenBy(Function(s) s.HoraInicio).ToList()
            Dim res As New List(Of SumarioLivroDePonto)
            ' The early return on no summaries also keeps the Min and Max of the dates below from
            ' running on an empty list.
            If sumarios.Count = 0 Then Return res

            ' The teachers are fetched in one batch keyed by id; only the teacher who gave each
            ' lesson is looked up.
            Dim professores = UtilService.DaIdentProfs(sumarios.Select(Function(s) s.Fk_Professor).Distinct().ToList())
            ' The two caches read each subject name and each shift number once per call, however
            ' many summaries share them.
            Dim disciplinas As New Dictionary(Of Integer, String)
            Dim turnos As New Dictionary(Of Integer, Integer)
            ' the class's enrolments: class number and the student's process number, by enrolment line
            Dim linhas = DB.Select(LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " Pk_LinhaMatricula", LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " Fk_OfertaTurno",
                                   Matricula.NumeroOrdemTurmaColumn.QualifiedName & " NumeroOrdem", Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno").
                From(LinhaMatricula.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                Where(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma).
                ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().ToList()
            ' The students' identifications are loaded in one batch and used for the process
            ' numbers.
            Dim alunos = UtilService.DaIdentAlunos(linhas.Select(Function(r) r.Try("Fk_Aluno", 0)).Distinct().ToList())
            Dim faltas As New List(Of DataRow)
            ' With no enrolment lines the absence query is skipped, so no In with an empty list is
            ' built, and no summary has any absences.
            If linhas.Count > 0 Then
                ' One query brings every absence of the class's lines between the first and the
                ' last summary date; each summary then picks its own absences from this list.
                faltas = DB.Select(MatriculaFaltum.Columns.Fk_LinhaMatricula, MatriculaFaltum.Columns.DataFalta, MatriculaFaltum.Columns.HoraInicio).
                    From(MatriculaFaltum.Schema).
                    Where(MatriculaFaltum.Columns.Fk_LinhaMatricula).In(linhas.Select(Function(r) r.Try("Pk_LinhaMatricula", 0)).ToList()).
                    And(MatriculaFaltum.DataFaltaColumn).IsBetweenAnd(sumarios.Min(Function(s) s.DataSumario).Date, sumarios.Max(Function(s) s.DataSumario).Date).
                    ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().ToList()
            End If

            For Each s In sumarios
                If Not disciplinas.ContainsKey(s.Fk_Disciplina) Then disciplinas(s.Fk_Disciplina) = New Disciplina(s.Fk_Disciplina).NomeExtenso
                If Not turnos.ContainsKey(s.Fk_OfertaTurno) Then turnos(s.Fk_OfertaTurno) = New OfertaTurno(s.Fk_OfertaTurno).Numero
                Dim sumario = s
                ' The class's lines in the summary's shift, keyed by line key; each line comes
                ' from its own LinhaMatricula row, so the keys do not repeat.
                Dim linhasDoTurno = linhas.Where(Function(r) r.Try("Fk_OfertaTurno", 0) = sumario.Fk_OfertaTurno).ToDictionary(Function(r) r.Try("Pk_LinhaMatricula", 0))
                ' An absence belongs to the lesson when its line is in the shift, its date matches
                ' and its start hour matches after trimming ("10:15 " matches "10:15"). Grouping
                ' by student lists a student with two lines in the shift only once, and the list
                ' is ordered by class number.
                Dim ausentes = faltas.Where(Function(f) linhasDoTurno.ContainsKey(f.Try(MatriculaFaltum.Columns.Fk_LinhaMatricula, 0)) AndAlso
                                                        f.Try(Of Date)(MatriculaFaltum.Columns.DataFalta, Date.MinValue).Date = sumario.DataSumario.Date AndAlso
                                                        f.Try(MatriculaFaltum.Columns.HoraInicio, "").Trim() = If(sumario.HoraInicio, "").Trim()).
                    Select(Function(f) linhasDoTurno(f.Try(MatriculaFaltum.Columns.Fk_LinhaMatricula, 0))).
                    GroupBy(Function(r) r.Try("Fk_Aluno", 0)).Select(Function(g) g.First()).OrderBy(Function(r) r.Try("NumeroOrdem", 0)).ToList()
                Dim professor As DALIDENT.Professor = Nothing
                ' A teacher missing from the batch leaves professor as Nothing, which prints as
                ' "".
                professores.TryGetValue(s.Fk_Professor, professor)
                ' The lesson counts as given by its own teacher when no replaced teacher is
                ' recorded (0).
                res.Add(New SumarioLivroDePonto With {
                    .DataSumario = s.DataSumario, .HoraInicio = s.HoraInicio, .HoraTermo = s.HoraTermo,
                    .Disciplina = disciplinas(s.Fk_Disciplina), .Professor = If(professor Is Nothing, "", professor.Nome),
                    .Turno = turnos(s.Fk_OfertaTurno).ToString(), .NumeroSumario = s.NumeroSumario, .Descricao = s.DescricaoSumario,
                    .Faltas = String.Join(", ", ausentes.Select(Function(r) r.Try("NumeroOrdem", 0))),
                    .FaltasProcesso = String.Join(", ", ausentes.Select(Function(r)
                                                                             Dim a As DALIDENT.IdentAluno = Nothing
                                                                             ' A student with no identification in the batch
                                                                             ' prints 0.
                                                                             Return If(alunos.TryGetValue(r.Try("Fk_Aluno", 0), a), a.NumeroProcesso, 0)
                                                                         End Function)),
                    .DaDaPeloProfessorOriginal = s.Fk_ProfessorQueFoiSubstituido = 0})
            Next
            Return res
        End Function

    End Class
End Namespace
