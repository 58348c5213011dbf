Imports BriteRix.DAL
Imports SubSonic
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data

Namespace API.Alunos
    ''' <summary>
    ''' The vocational track's students as the apps ask them (BriteRix's records), in the shape the
    ''' regular and recurrent tracks give them.
    ''' </summary>
    Public Class ProfissionalAlunosService

        ''' <summary>
        ''' The students on the teacher's active shifts of the class, one per enrolment line, in class order,
        ''' as RecorrenteAPIService lists the recurrent ones. Lines of students who do not attend ("NF") come
        ''' only with incluiNaoFrequentam. With preenchePercentagemFaltas each gets its absences and their
        ''' share of the subject's limit.
        ''' </summary>
        Public Shared Function GetAlunosTurmaProfessor(ByVal idEscola As Integer, ByVal incluiNaoFrequentam As Boolean, ByVal idProfessor As Integer, ByVal idTurma As Integer, ByVal preenchePercentagemFaltas As Boolean) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
            ' Filled only from lines that pass the "NF" filter; when none pass, the empty list
            ' comes back before any identity or absence lookup.
            Dim lista As New List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)
            ' Rows start from the teacher's shifts, so each row is one enrolment line on one of
            ' their active shifts of the class, and a student on two of those shifts comes twice.
            ' The left join keeps lines with no situation; their abbreviation then reads as empty
            ' and so is never "NF".
            Dim q As SqlQuery = DB.Select(Matricula.NumeroOrdemTurmaColumn, Matricula.Fk_AlunoColumn, Matricula.Pk_MatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn,
                                          LinhaMatricula.Fk_SituacaoMatriculaColumn, SituacaoMatricula.AbreviaturaColumn, Turma.Fk_AnoColumn, OfertaCurricular.NumMaximoFaltasColumn) _
                .From(ProfessorTurno.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .LeftOuterJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn) _
                .Where(ProfessorTurno.Fk_ProfessorColumn).IsEqualTo(idProfessor) _
                .And(ProfessorTurno.ActivoColumn).IsEqualTo(True) _
                .And(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(idTurma)
            ' Sorting by the class order number here fixes the order of the result, because every
            ' later loop keeps row order.
            Dim dt As DataTable = q.OrderAsc(Matricula.NumeroOrdemTurmaColumn.QualifiedName).ExecuteDataSet().Tables(0)

            Dim linhas As New List(Of DataRow)
            For Each r As DataRow In dt.Rows
                If Not incluiNaoFrequentam AndAlso r.Try(Of String)(SituacaoMatricula.Columns.Abreviatura, "") = "NF" Then Continue For
                linhas.Add(r)
            Next
            ' Returning here also keeps the IN lists of the next queries from ever being empty.
            If linhas.Count = 0 Then Return lista

            ' Each student is collected once, so one query fetches the identity records for the
            ' whole list.
            Dim idsAlunos As List(Of Integer) = linhas.Select(Function(r) r.Try(Matricula.Columns.Fk_Aluno, 0)).Distinct().ToList()
            ' The dictionary is keyed by the identity record's key, which is the line's
            ' Matricula.Fk_Aluno. A student with no identity record gets no entry here.
            Dim alunos As Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno) = New InovarDal.DALIDENT.IdentAlunoCollection().Where(InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, idsAlunos).Load.GetList().ToDictionary(Function(a) a.Pk_IdentAluno)

            Dim faltasPorLinha As New Dictionary(Of Integer, Integer)
            ' Without preenchePercentagemFaltas the map stays empty, so no absence query runs and
            ' every total and share below is 0.
            If preenchePercentagemFaltas Then faltasPorLinha = ContaFaltasPorLinha(linhas.Select(Function(r) r.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0)).Distinct().ToList())

            For Each r As DataRow In linhas
                Dim idAluno As Integer = r.Try(Matricula.Columns.Fk_Aluno, 0)
                Dim idLinha As Integer = r.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0)
                Dim nome As String = ""
                Dim processo As Integer = 0
                Dim idade As Integer = 0
                ' A student missing from the identity records keeps an empty name, process 0 and
                ' age 0. A student with no birth date keeps age 0.
                If alunos.ContainsKey(idAluno) Then
                    nome = alunos(idAluno).Nome
                    processo = alunos(idAluno).NumeroProcesso
                    If alunos(idAluno).NascimentoHasValue Then idade = CalculaIdade(alunos(idAluno).Nascimento)
                End If
                ' Lines with no recorded absence are not in the map and count 0.
                Dim total As Integer = If(faltasPorLinha.ContainsKey(idLinha), faltasPorLinha(idLinha), 0)
                ' Worked case for the share below: 7 absences against a limit of 30 give 7 × 100 /
                ' 30 = 23.33 after rounding to two places. 36 against 30 give 120, so the share
                ' can pass 100.
                Dim limite As Integer = r.Try(OfertaCurricular.Columns.NumMaximoFaltas, 0)
                ' The share is of the subject offer's absence limit (NumMaximoFaltas); no limit gives 0.
                Dim percentagem As Double = If(limite > 0, Math.Round(total * 100.0 / limite, 2), 0)
                ' The DTO is built by position, so the argument order must follow its constructor.
                ' AppItem.Profissional tags the entry as coming from the vocational track.
                lista.Add(New BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor(r.Try(Matricula.Columns.NumeroOrdemTurma, 0), idAluno, nome, idade,
                                                                                 r.Try(Of String)(SituacaoMatricula.Columns.Abreviatura, ""), processo,
                                                                                 r.Try(Matricula.Columns.Pk_Matricula, 0), idLinha, idTurma, r.Try(Turma.Columns.Fk_Ano, 0),
                                                                                 percentagem, r.Try(LinhaMatricula.Columns.Fk_SituacaoMatricula, 0), total, AppItem.Profissional))
            Next
            Return lista
        End Function

        ''' <summary>
        ''' Age in whole years today is the year difference, less one when this year's birthday is
        ''' still to come. Someone born in June and checked in March fifteen years later gets 15,
        ''' then 14. A birth date in the future gives a negative count, which Math.Max turns into 0.
        ''' </summary>
        Private Shared Function CalculaIdade(ByVal nascimento As Date) As Integer
            Dim anos As Integer = Date.Today.Year - nascimento.Year
            If nascimento.Date > Date.Today.AddYears(-anos) Then anos -= 1
            Return Math.Max(anos, 0)
        End Function

        ''' <summary>The number of absences (one per lesson time and type) recorded on each enrolment line.</summary>
        Private Shared Function ContaFaltasPorLinha(ByVal idsLinhas As List(Of Integer)) As Dictionary(Of Integer, Integer)
            ' The count covers the period rows over every day of each line. Because of the inner
            ' join, only lines with at least one such row come back; callers read the others as 0.
            Dim dic As New Dictionary(Of Integer, Integer)
            If idsLinhas.Count = 0 Then Return dic
            Dim dt As DataTable = DB.Select(New Aggregate(LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy),
                                            New Aggregate(TempoTipoFaltum.Pk_TempoTipoFaltaColumn, "Total", AggregateFunction.Count)) _
                .From(LinhaMatriculaFaltum.Schema) _
                .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                .Where(LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn).In(idsLinhas) _
                .ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                dic(r.Try("IDLinhaMatricula", 0)) = r.Try("Total", 0)
            Next
            Return dic
        End Function

    End Class
End Namespace
