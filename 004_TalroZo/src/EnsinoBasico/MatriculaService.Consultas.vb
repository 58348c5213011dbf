' Query helpers on the enrollment service read enrollment data through SubSonic query builders and
' raw SQL, and return lists, dictionaries and small result objects. Two methods list the students
' who can appear in a lesson summary. The first follows the summary's OfertaTurno lines that are
' active on the summary date, and expands joint lessons to every linked summary. The second
' follows support records for the summary's subject, teacher, group and school year. Both resolve
' names and process numbers with one batched UtilService.DaIdentAlunos call per result table. The
' other methods map enrollment ids to classes, students, courses and foreign-language slots, and
' each method runs its own queries without shared state.
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT

Namespace EnsinoBasico
Partial Public Class MatriculaService

#Region "Métodos Publicos"

    ''' <summary>
    ''' Loads the summary by id. When it carries a joint-lessons key, every summary sharing that key
    ''' is loaded too, so students of each linked OfertaTurno are collected. Results are appended
    ''' summary by summary with no merging, so a student enrolled in two linked offers appears once
    ''' per offer.
    ''' </summary>
    Public Function GetAlunosNoSumario(sumarioId As Integer) As List(Of AlunoPossivelNoSumario)

        Dim alunos = New List(Of AlunoPossivelNoSumario)

        Dim rec As New ProfessorSumario(sumarioId)

        Dim listRec As New ProfessorSumarioCollection

        ' An empty key means a stand-alone summary, so only this record is processed. For example,
        ' summaries 10 and 11 sharing key K both end up in listRec, and both offers' students are
        ' returned.
        If (rec.SumarioAulasConjuntas.NullOrEmpty()) Then
            listRec.Add(rec)
        Else
            ' The equality filter on the same key also matches the loaded record itself, so the
            ' original summary is processed again as part of the collection.
            listRec = New ProfessorSumarioCollection().Where(ProfessorSumario.Columns.SumarioAulasConjuntas, rec.SumarioAulasConjuntas).Load()
        End If

        ' A student qualifies when the enrollment date is on or before the summary day, and both
        ' the enrollment and its line are either in situation 1 or changed situation after that
        ' day. For example, with a summary on 10 March, an enrollment in situation 2 that changed
        ' on 15 March is included, and one that changed on 5 March is excluded. The summary date's
        ' time part is dropped before binding.
        For Each rc In listRec
            'Obter alunos matriculados na OfertaTurno
            'Obter alunos matriculados após a data de aplicação do Sumário
            Using dt = SQL.Q(BdItem.EnsinoBasico, DB.Select(Matricula.Fk_AlunoColumn.QualifiedName & " AlunoId").From(LinhaMatricula.Schema) _
                    .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).BuildSqlStatement _
                    & " WHERE " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = @Fk_OfertaTurno " _
                    & " AND " & Matricula.DataMatriculaColumn.QualifiedName & " <= @DataSumario " _
                    & " AND (" & Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " = 1" _
                    & " OR " & Matricula.DataSituacaoDaMatriculaColumn.QualifiedName & " > @DataSumario)" _
                    & " AND (" & LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " = 1" _
                    & " OR " & LinhaMatricula.DataSituacaoColumn.QualifiedName & " > @DataSumario)",
                                SQL.Parameter("Fk_OfertaTurno", rc.Fk_OfertaTurno),
                                SQL.Parameter("DataSumario", rc.DataSumario.Date))
                ' Identity data is fetched once for the distinct student ids instead of once per
                ' row. Ids with no identity fall back to a new IdentAluno, so Processo and Nome
                ' take its defaults.
                Dim dicIdentAluno = UtilService.DaIdentAlunos(dt.Distinct("AlunoId"))

                ' Rows are read without DISTINCT, so a student reached through several matching
                ' lines yields one entry per row.
                For Each dr As DataRow In dt.Rows
                    ' A missing or null id reads as 0.
                    Dim alunoId = dr.Try("AlunoId", 0)
                    Dim identAluno = dicIdentAluno.Try(alunoId, New IdentAluno)
                    alunos.Add(New AlunoPossivelNoSumario With {.AlunoId = alunoId, .SumarioId = sumarioId, .Processo = identAluno.NumeroProcesso, .Nome = identAluno.Nome})
                Next
            End Using
        Next

        Return alunos
    End Function

    ''' <summary>
    ''' Support-lesson variant. The SumarioApoioIndividual record supplies subject, teacher, group
    ''' and date. Unlike GetAlunosNoSumario, this query has no lower bound on the enrollment date
    ''' and no line-level situation check, only the enrollment situation and the school year.
    ''' </summary>
    Public Function GetAlunosNoSumarioApoio(sumarioId As Integer) As List(Of AlunoPossivelNoSumario)

        Dim alunos = New List(Of AlunoPossivelNoSumario)

        Dim anoLectivo As New AnoLectivoService
        'Obter alunos matriculados na OfertaTurno
        'Obter alunos matriculados após a data de aplicação do Sumário

        Dim sumarioApoioIndividual As New SumarioApoioIndividual(sumarioId)
        ' Passing the summary date as both bounds asks for the school year that contains that
        ' single day. The result becomes the anoLectivo parameter below.
        Dim ano = anoLectivo.DaAnoLectivoEntreDatas(sumarioApoioIndividual.DataSumario, sumarioApoioIndividual.DataSumario)
        ' Matricula is joined on the student, not on an enrollment id. A student with several
        ' enrollments in classes of that year therefore produces several rows. The
        ' FichaApoio-to-Turma year equality keeps only classes in the record's year.
        Using dt = SQL.Q(BdItem.EnsinoBasico, DB.Select(FichaApoio.Fk_AlunoColumn.QualifiedName & " AlunoId").From(FichaApoio.Schema).InnerJoin(Matricula.Fk_AlunoColumn, FichaApoio.Fk_AlunoColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).BuildSqlStatement _
                & " WHERE " & FichaApoio.Fk_DisciplinaColumn.QualifiedName & " = @Fk_Disciplina " _
                & " AND " & FichaApoio.Fk_ProfessorApoioColumn.QualifiedName & " = @Fk_Professor " _
                & " AND " & FichaApoio.GrupoColumn.QualifiedName & " = @Grupo " _
                & " AND " & FichaApoio.AnoLectivoColumn.QualifiedName & " = " & Turma.AnoLectivoColumn.QualifiedName & " AND (" & Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " = 1 OR " & Matricula.DataSituacaoDaMatriculaColumn.QualifiedName & " > @DataSumario ) AND " & FichaApoio.AnoLectivoColumn.QualifiedName & " = @anoLectivo ",
                                    SQL.Parameter("Fk_Disciplina", sumarioApoioIndividual.Fk_Disciplina),
                                    SQL.Parameter("Fk_Professor", sumarioApoioIndividual.Fk_Professor),
                                    SQL.Parameter("Grupo", sumarioApoioIndividual.Grupo),
                                    SQL.Parameter("DataSumario", sumarioApoioIndividual.DataSumario.Date),
                                    SQL.Parameter("anoLectivo", ano))
            ' As in GetAlunosNoSumario, identities are batched over distinct ids while the loop
            ' below still emits one entry per row.
            Dim dicIdentAluno = UtilService.DaIdentAlunos(dt.Distinct("AlunoId"))

            For Each dr As DataRow In dt.Rows
                Dim alunoId = dr.Try("AlunoId", 0)
                Dim identAluno = dicIdentAluno.Try(alunoId, New IdentAluno)
                alunos.Add(New AlunoPossivelNoSumario With {.AlunoId = alunoId, .SumarioId = sumarioId, .Processo = identAluno.NumeroProcesso, .Nome = identAluno.Nome})
            Next
        End Using

        Return alunos
    End Function

    ''' <summary>
    ''' Always returns the three keys LEI, LEII and LEIII. A slot with no matching subject keeps a
    ''' new LinguaEstrangeira with default fields, so callers can index all three keys without
    ''' checking.
    ''' </summary>
    Public Function GetLinguasEstrangeiras(matriculaId As Integer) As Dictionary(Of String, LinguaEstrangeira)
        Dim lingua As New Dictionary(Of String, LinguaEstrangeira)

        lingua("LEI") = New LinguaEstrangeira
        lingua("LEII") = New LinguaEstrangeira
        lingua("LEIII") = New LinguaEstrangeira

        ' Only active lines of this enrollment, in option groups 21 to 26 inclusive and 43, are read.
        ' Grouping collapses repeated subject and group pairs.
        Using dtMatriculas = DB.Select(Disciplina.Pk_DisciplinaColumn.Group("DisciplinaId"),
                                   Disciplina.NomeExtensoColumn.Group("NomeExtenso"),
                                   MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("Fk_GrupoOpcaoDisciplinar")) _
        .From(LinhaMatricula.Schema) _
        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
        .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
        .Where(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1) _
        .And(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(matriculaId) _
        .And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).In(21, 22, 23, 24, 25, 26, 43) _
        .ExecuteDataSet().Tables(0)

            ' Option groups 21, 22 and 25 fill the LEI slot. Only the first row returned by Select
            ' is used when several match. For example, lines in groups 22 and 43 fill LEI and
            ' LEIII and leave LEII at its default.
            Dim rows = dtMatriculas.Select("Fk_GrupoOpcaoDisciplinar IN (21, 22, 25)")
            If rows.Length <> 0 Then lingua("LEI") = New LinguaEstrangeira With {.Disciplina = rows(0).Try(Of String)("NomeExtenso", ""), .DisciplinaId = rows(0).Try("DisciplinaId", 0)}

            ' Groups 23, 24 and 26 fill the LEII slot, with the same first-row rule.
            rows = dtMatriculas.Select("Fk_GrupoOpcaoDisciplinar IN (23, 24, 26)")
            If rows.Length <> 0 Then lingua("LEII") = New LinguaEstrangeira With {.Disciplina = rows(0).Try(Of String)("NomeExtenso", ""), .DisciplinaId = rows(0).Try("DisciplinaId", 0)}

            ' Only group 43 fills the LEIII slot.
            rows = dtMatriculas.Select("Fk_GrupoOpcaoDisciplinar IN (43)")
            If rows.Length <> 0 Then lingua("LEIII") = New LinguaEstrangeira With {.Disciplina = rows(0).Try(Of String)("NomeExtenso", ""), .DisciplinaId = rows(0).Try("DisciplinaId", 0)}
        End Using

        Return lingua
    End Function

    ''' <summary>
    ''' Returns the distinct class ids of the given enrollments. An empty input returns at once, so
    ''' no query is built with an empty IN list.
    ''' </summary>
    Public Function GetTurmasId(matriculasId As IEnumerable(Of Integer)) As List(Of Integer)
        If (matriculasId.Count() = 0) Then Return New List(Of Integer)

        Using dt = DB.Select(Matricula.Fk_TurmaColumn.QualifiedName & " TurmaId").From(Matricula.Schema) _
            .Where(Matricula.Columns.Pk_Matricula).In(matriculasId) _
            .ExecuteDataSet().Tables(0)

            ' The return value is computed before the Using block disposes the table.
            Return dt.Distinct("TurmaId")

        End Using
    End Function

    ''' <summary>
    ''' Default fields are filled first, so an id of 0 or an id with no row still returns an object
    ''' that echoes fkMatricula and has zero student and course. The join reaches the course through
    ''' OfertaCurricular on the enrollment's class. A class with several curricular offers yields
    ''' several rows, and only the first row is read.
    ''' </summary>
    Public Function GetAlunoCurso(fkMatricula As Integer) As MatriculaAlunoCurso
        Dim colecaoAlunoCurso As New MatriculaAlunoCurso
        With colecaoAlunoCurso
            .fkMatricula = fkMatricula
            .fkCurso = 0
            .fkAluno = 0
        End With

        If fkMatricula = 0 Then Return colecaoAlunoCurso

        Dim dt As DataTable = DB.Select(Matricula.Columns.Pk_Matricula,
                                        Matricula.Columns.Fk_Aluno,
                                        MatrizCurricular.Columns.Fk_Curso).From(Matricula.Schema) _
                                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                                .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(fkMatricula) _
                                .ExecuteDataSet().Tables(0)

        ' No row leaves the defaults set above.
        If IsNothing(dt) OrElse dt.Rows.Count = 0 Then Return colecaoAlunoCurso

        colecaoAlunoCurso.fkAluno = dt.Rows(0).Try(Of Integer)(Matricula.Columns.Fk_Aluno, 0)
        colecaoAlunoCurso.fkCurso = dt.Rows(0).Try(Of Integer)(MatrizCurricular.Columns.Fk_Curso, 0)

        Return colecaoAlunoCurso
    End Function

    ''' <summary>
    ''' Same pattern as GetAlunoCurso with class, year, level and dates added. DataSituacao starts
    ''' as Nothing and stays null when the enrollment has no situation date.
    ''' </summary>
    Public Function GetAlunoCursoTurma(fkMatricula As Integer) As MatriculaAlunoCursoTurma
        Dim colecaoAlunoCursoTurma As New MatriculaAlunoCursoTurma
        With colecaoAlunoCursoTurma
            .fkMatricula = fkMatricula
            .fkCurso = 0
            .fkAluno = 0
            .fkSituacao = 0
            .fkTurma = 0
            .AnoLectivo = 0
            .fkAno = 0
            .fkNivelEnsino = 0
            .NomeCurso = ""
            .NomeTurma = ""
            .DataMatricula = Date.MinValue
            .DataSituacao = Nothing
        End With

        If fkMatricula = 0 Then Return colecaoAlunoCursoTurma

        ' The name and situation columns are aliased with their plain column names, so the reads
        ' below can find them by Curso.Columns.Nome and Matricula.Columns.Fk_SituacaoDaMatricula.
        ' As in GetAlunoCurso, several curricular offers on the class can give several rows, and
        ' only the first is used.
        Dim dt As DataTable = DB.Select(Matricula.Columns.Pk_Matricula,
                                        Matricula.Columns.DataMatricula,
                                        Matricula.Columns.DataSituacaoDaMatricula,
                                        Curso.Columns.Pk_Curso,
                                        Curso.NomeColumn.QualifiedName & " " & Curso.Columns.Nome,
                                        Curso.Columns.Fk_NivelEnsino,
                                        Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " " & Matricula.Columns.Fk_SituacaoDaMatricula,
                                        Turma.Columns.Pk_Turma,
                                        Turma.Columns.AnoLectivo,
                                        Turma.Columns.Fk_Ano,
                                        Turma.Columns.Designacao) _
                                .From(Matricula.Schema) _
                                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                                .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                                .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(fkMatricula) _
                                .ExecuteDataSet().Tables(0)

        If IsNothing(dt) OrElse dt.Rows.Count = 0 Then Return colecaoAlunoCursoTurma

        With colecaoAlunoCursoTurma
            ' Overwrites fkMatricula with the same id read back from the row.
            .fkMatricula = dt.Rows(0).Try(Of Integer)(Matricula.Columns.Pk_Matricula, 0)
            .DataMatricula = dt.Rows(0).Try(Of Date)(Matricula.Columns.DataMatricula)
            ' Reading as Date? keeps a null situation date as Nothing instead of a default date.
            .DataSituacao = dt.Rows(0).Try(Of Date?)(Matricula.Columns.DataSituacaoDaMatricula)
            .fkCurso = dt.Rows(0).Try(Of Integer)(Curso.Columns.Pk_Curso, 0)
            .NomeCurso = dt.Rows(0).Try(Of String)(Curso.Columns.Nome, "")
            .fkNivelEnsino = dt.Rows(0).Try(Of Integer)(Curso.Columns.Fk_NivelEnsino, 0)
            .fkSituacao = dt.Rows(0).Try(Of Integer)(Matricula.Columns.Fk_SituacaoDaMatricula, 0)
            .fkTurma = dt.Rows(0).Try(Of Integer)(Turma.Columns.Pk_Turma, 0)
            .fkAno = dt.Rows(0).Try(Of Integer)(Turma.Columns.Fk_Ano, 0)
            .AnoLectivo = dt.Rows(0).Try(Of Integer)(Turma.Columns.AnoLectivo, 0)
            .NomeTurma = dt.Rows(0).Try(Of String)(Turma.Columns.Designacao, "")
        End With

        Return colecaoAlunoCursoTurma
    End Function

    ''' <summary>
    ''' Finds the student's enrollment at Fk_Nivel equal to anoId that has a line in an offer of the
    ''' given course. ExecuteScalar takes the first column of the first row. Ascending order on the
    ''' situation code makes the lowest code win, so an enrollment in situation 1 is picked before
    ''' one in situation 3.
    ''' </summary>
    Public Function GetMatriculaId(cursoId As Integer, anoId As Integer, alunoId As Integer) As Integer
        Return DB.Select(Matricula.Pk_MatriculaColumn.QualifiedName).From(Matricula.Schema) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(alunoId) _
            .And(Matricula.Columns.Fk_Nivel).IsEqualTo(anoId) _
            .And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(cursoId) _
            .OrderAsc(Matricula.Columns.Fk_SituacaoDaMatricula) _
            .ExecuteScalar(Of Integer)()

    End Function

    ''' <summary>
    ''' Returns one entry per distinct enrollment, class and course combination of the student, or
    ''' an empty list for id 0 or no rows.
    ''' </summary>
    Public Function GetCursosDoAluno(fkAluno As Integer) As IEnumerable(Of MatriculaAlunoCursoTurma)
        Dim lstAlunoCursoTurma As New List(Of MatriculaAlunoCursoTurma)


        If fkAluno = 0 Then Return lstAlunoCursoTurma


        ' Prefixing the first column with DISTINCT applies to the whole select list. This
        ' collapses identical rows that come from several curricular offers on the same class.
        Dim dt As DataTable = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula,
                                        Matricula.Columns.DataMatricula,
                                        Matricula.Columns.DataSituacaoDaMatricula,
                                        Curso.Columns.Pk_Curso,
                                        Curso.NomeColumn.QualifiedName & " " & Curso.Columns.Nome,
                                        Curso.Columns.Fk_NivelEnsino,
                                        Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " " & Matricula.Columns.Fk_SituacaoDaMatricula,
                                        Turma.Columns.Pk_Turma,
                                        Turma.Columns.AnoLectivo,
                                        Turma.Columns.Fk_Ano,
                                        Turma.Columns.Designacao) _
                                .From(Matricula.Schema) _
                                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                                .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                                .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(fkAluno) _
                                .ExecuteDataSet().Tables(0)

        If IsNothing(dt) OrElse dt.Rows.Count = 0 Then Return lstAlunoCursoTurma

        For Each dr As DataRow In dt.Rows

            Dim alunoCursoTurma As New MatriculaAlunoCursoTurma
            With alunoCursoTurma
                .fkAluno = fkAluno
                .fkMatricula = dr.Try(Of Integer)(Matricula.Columns.Pk_Matricula, 0)
                .DataMatricula = dr.Try(Of Date)(Matricula.Columns.DataMatricula)
                .DataSituacao = dr.Try(Of Date?)(Matricula.Columns.DataSituacaoDaMatricula)
                .fkCurso = dr.Try(Of Integer)(Curso.Columns.Pk_Curso, 0)
                .NomeCurso = dr.Try(Of String)(Curso.Columns.Nome, "")
                .fkNivelEnsino = dr.Try(Of Integer)(Curso.Columns.Fk_NivelEnsino, 0)
                .fkSituacao = dr.Try(Of Integer)(Matricula.Columns.Fk_SituacaoDaMatricula, 0)
                .fkTurma = dr.Try(Of Integer)(Turma.Columns.Pk_Turma, 0)
                .fkAno = dr.Try(Of Integer)(Turma.Columns.Fk_Ano, 0)
                .AnoLectivo = dr.Try(Of Integer)(Turma.Columns.AnoLectivo, 0)
                .NomeTurma = dr.Try(Of String)(Turma.Columns.Designacao, "")


            End With
            lstAlunoCursoTurma.Add(alunoCursoTurma)
        Next

        ' OrderBy is deferred, so the ascending sort by UltimaDataMatricula runs only when the
        ' caller enumerates the result.
        Return lstAlunoCursoTurma.OrderBy(Function(x) x.UltimaDataMatricula)
    End Function

#End Region

#Region "Metodos Shared"

    ''' <summary>
    ''' Builds the IN list by joining the ids with ToCsv into the SQL text. An empty list returns at
    ''' once, so the statement never ends with an empty in (). The result holds each student id
    ''' once.
    ''' </summary>
    Public Shared Function GetListaIdAlunoDasMatriculas(ByVal lIdMatriculas As List(Of Integer)) As List(Of Integer)
        If lIdMatriculas.Count = 0 Then Return New List(Of Integer)
        Dim strQuery As String = "select " & Matricula.Columns.Fk_Aluno _
                                    & " from " & Tables.Matricula _
                                    & " where " & Matricula.Columns.Pk_Matricula & " in (" & lIdMatriculas.ToCsv & ")"
        Dim dt As DataTable = SQL.Q(BdItem.EnsinoBasico, strQuery, SQL.EmptyParam)
        Return dt.Distinct(Matricula.Columns.Fk_Aluno)
    End Function

    ''' <summary>
    ''' A null or empty input returns an empty dictionary without querying. Otherwise the ids go
    ''' into an IN list the same way as in GetListaIdAlunoDasMatriculas.
    ''' </summary>
    Public Shared Function GetDictionaryIdMatriculaIdAluno(idsMatriculas As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
        If idsMatriculas Is Nothing OrElse Not idsMatriculas.Any Then
            Return New Dictionary(Of Integer, Integer)
        End If
        Dim strQuery As String = "select " & Matricula.Columns.Pk_Matricula & "," & Matricula.Columns.Fk_Aluno _
                                    & " from " & Tables.Matricula _
                                    & " where " & Matricula.Columns.Pk_Matricula & " in (" & idsMatriculas.ToCsv & ")"

        Dim dt As DataTable = SQL.Q(BdItem.EnsinoBasico, strQuery, SQL.EmptyParam)

        Dim rst As New Dictionary(Of Integer, Integer)

        For Each dr As DataRow In dt.Rows
            ' Assigning through the indexer lets a repeated enrollment id overwrite the earlier
            ' entry instead of throwing. A missing value maps to 0.
            rst(dr.Try(Matricula.Columns.Pk_Matricula, 0)) = dr.Try(Matricula.Columns.Fk_Aluno, 0)
        Next

        Return rst
    End Function

#End Region

End Class
End Namespace
