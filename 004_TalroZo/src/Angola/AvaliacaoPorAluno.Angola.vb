' Loads and saves per-student, per-discipline term assessments for a class. Enrolment and
' curriculum rows come from the basic-education database, names and process numbers from the
' identity database, absence counts from the secondary-education absence service, and grades from
' the version 3 assessments API. GetAlunosDaTurma builds one AlunoAvaliar per student of a class;
' the two public GetAluno overloads each run a single-student query and pass the table to the
' DataTable overload, which does the assembling. Each discipline carries three terms keyed by
' Momento "1", "2" and "3", with extra components only on the third. SaveAvaliacaoAluno writes
' that structure back per discipline and term and stores the returned ids in the same AvaliacaoId
' fields the loaders fill.
Imports InovarDal
Imports MilaLia
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports ServiceStack.Text
Imports ServiceStack

Namespace Angola
''' <summary>
''' Every method here returns or consumes AlunoAvaliar objects whose Disciplinas hold
''' DisciplinaAvaliar entries with per-term fields suffixed 1, 2 and 3. The read side and
''' SaveAvaliacaoAluno must agree on which fields belong to which term.
''' </summary>
Public Class AvaliacaoPorAluno
    Inherits AvaliacaoPorAlunoBase
    ''' <summary>
    ''' Builds the assessment view of a whole class in bulk. It runs one enrolment query and one
    ''' identity query for the class, one API call per discipline and three absence calls per
    ''' student per discipline. It then joins these in memory by student, discipline and term.
    ''' idProf is copied into ProfessorId of each result, so a later save records that teacher.
    ''' </summary>
    Public Overrides Function GetAlunosDaTurma(idTurma As Integer, idProf As Integer) As List(Of AlunoAvaliar)
        ' Loads the class record by key; its AnoLectivo picks the school year for the term dates,
        ' and its Pk_Turma, AnoLectivo and Fk_Ano are copied into every student.
        Dim turma As New DALENSINOBASICO.Turma(idTurma)
        ' Putting DISTINCT in front of the first column makes the whole SELECT distinct. That
        ' collapses duplicate rows from the enrolment-line and offer joins, leaving roughly one
        ' row per enrolment and discipline. A student with four disciplines therefore yields four
        ' rows that share the same enrolment columns.
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(
                                                        $"DISTINCT {DALENSINOBASICO.Matricula.Columns.Pk_Matricula}",
                                                        DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
                                                        DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma,
                                                        DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula,
                                                        DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula,
                                                        DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina,
                                                        DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                                                        DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                                        DALENSINOBASICO.MatrizCurricular.Columns.Categoria,
                                                        DALENSINOBASICO.Matricula.Columns.Cei,
                                                        DALENSINOBASICO.Matricula.Columns.AlunoComNEE) _
                                                .From(DALENSINOBASICO.Turma.Schema) _
                                                .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                                                .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                                .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                                .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                                .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                                                .Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma).ExecuteDataSet.Tables(0)


        ' Distinct student ids from the class rows drive the main loop, so each student appears
        ' once in the result even though dt has one row per discipline.
        Dim alunos As List(Of Integer) = dt.Distinct(DALENSINOBASICO.Matricula.Columns.Fk_Aluno)
        ' Builds a lookup from situation id to its situation record, from only the ids present in
        ' this class, so SituacaoTexto can be read without a query per student.
        Dim hSituacaes As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(dt.Distinct(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula))
        ' Fetches name and process number for all students of the class in one IN query, rather
        ' than one query per student.
        Dim dtAlunosIdent As DataTable = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno,
                                                            DALIDENT.IdentAluno.Columns.Nome,
                                                            DALIDENT.IdentAluno.Columns.NumeroProcesso) _
                                                    .From(DALIDENT.IdentAluno.Schema) _
                                                    .Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(alunos).ExecuteDataSet.Tables(0)

        ' The distinct disciplines of the class decide which assessment lists are requested from
        ' the API below.
        Dim colDisciplinasTurma As List(Of Integer) = dt.Distinct(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina)

        ' The API is built with an empty first argument here, while SaveAvaliacaoAluno passes a
        ' value built from user and ip; reading needs no user context in the shown code.
        Dim apiAvaliacao As New Avaliacoes.V3.API("", MilaLia.Core.[Shared].AppItem.Inovar)

        Dim colAvaliacoes As New List(Of Avaliacoes.V3.Avaliacao)

        ' Collects every assessment of the class for each of its disciplines into one list. The
        ' per-student and per-term lookups below are then in-memory Find calls instead of API
        ' calls.
        For Each nDisciplinaTurma As Integer In colDisciplinasTurma
            colAvaliacoes.AddRange(apiAvaliacao.ListarAvaliacoesDaTurmaEDisciplina(idTurma, nDisciplinaTurma))
        Next

        'Faltas
        Dim anoLetivo As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, turma.AnoLectivo)

        ' Collects one AlunoAvaliar per student; tempAluno is reassigned on each pass of the loop.
        Dim alunosAvaliacao As New List(Of AlunoAvaliar)
        Dim tempAluno As AlunoAvaliar

        ' The loop order follows the distinct-id list, not NumeroOrdemTurma, so callers that need
        ' class order must sort the result.
        For Each nAlunoId As Integer In alunos
            ' The identity row for this student, found by primary key in the in-memory identity
            ' table.
            Dim rAluno As DataRow() = dtAlunosIdent.Select($"{DALIDENT.IdentAluno.Columns.Pk_IdentAluno} = {nAlunoId}")
            Dim rMatricula As DataRow() = dt.Select($"{DALENSINOBASICO.Matricula.Columns.Fk_Aluno} = {nAlunoId}")

            ' Skips a student id with no enrolment rows; rMatricula.First below needs at least one
            ' row.
            If rMatricula.Count = 0 Then Continue For
            ' Enrolment-level values are taken from the first row for the student. They are the
            ' same on every discipline row of one enrolment, because only the discipline columns
            ' vary between those rows.
            Dim nMatriculaId As Integer = rMatricula.First.Try(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0)
            Dim nAlunoComId As Integer = rMatricula.First.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)
            Dim nNumeroOrdemTurma As Integer = rMatricula.First.Try(DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma, 0)
            Dim nSituacaoId As Integer = rMatricula.First.Try(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula, 0)
            ' Try returns the fallback when the column cannot be read, so a missing situation date
            ' surfaces as 1 January 1900 instead of failing.
            Dim dtData As Date = rMatricula.First.Try(Of Date)(DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula, New Date(1900, 1, 1))
            Dim nProcesso As Integer = rAluno.First.Try(DALIDENT.IdentAluno.Columns.NumeroProcesso, 0)
            Dim sNome As String = rAluno.First.Try(Of String)(DALIDENT.IdentAluno.Columns.Nome, "")
            ' The student is flagged when either the Cei or the AlunoComNEE column is true. For
            ' example, Cei false and AlunoComNEE true gives True, and both unreadable give False.
            Dim bIsCEIouNEE As Boolean = rMatricula.First.Try(Of Boolean)(DALENSINOBASICO.Matricula.Columns.Cei, False) OrElse rMatricula.First.Try(Of Boolean)(DALENSINOBASICO.Matricula.Columns.AlunoComNEE, False)

            ' SituacaoTexto takes the abbreviation from the situation lookup built above, keyed by
            ' the situation id read from this student's first row.
            tempAluno = New AlunoAvaliar With {
                .AlunoId = nAlunoComId,
                .CEIOuNEE = bIsCEIouNEE,
                .DataSituacao = dtData,
                .Nome = sNome,
                .NumOrdem = nNumeroOrdemTurma,
                .Processo = nProcesso,
                .SituacaoId = nSituacaoId,
                .SituacaoTexto = hSituacaes(nSituacaoId).Abreviatura,
                .TurmaId = turma.Pk_Turma,
                .AnoLetivo = turma.AnoLectivo,
                .NivelId = turma.Fk_Ano,
                .ProfessorId = idProf,
                .MatriculaId = nMatriculaId
                }

            ' Each row of the student is one discipline, so this loop adds exactly one
            ' DisciplinaAvaliar per row to the student.
            For Each rDisciplina As DataRow In rMatricula
                Dim nDisciplinaId As Integer = rDisciplina.Try(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)
                Dim sDisciplinaNomeExtenso As String = rDisciplina.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
                Dim nGrupoId As Integer = rDisciplina.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim sComponente As String = rDisciplina.Try(DALENSINOBASICO.MatrizCurricular.Columns.Categoria)

                ' Builds a minimal discipline descriptor carrying only the discipline id and group
                ' id, with every other argument zeroed or empty. The absence service only needs
                ' that much to count absences for one discipline.
                Dim newDisciplinaAvaliar As New DTODisciplinasTurma(nDisciplinaId, 0, 0, 0, nGrupoId, "", "", 0, "", 0, 0, 0.0, False, "", 0, False, 0, 0.0)

                ' Requests absence counts for this one enrolment and discipline three times, once
                ' per term. Each call gets that term's start and end dates from the school year
                ' record and the term number 1, 2 or 3. A student with four disciplines therefore
                ' causes twelve service calls.
                Dim dtFaltas As DataTable = New EnsinoSecundario.FaltasService().DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer)({nMatriculaId}), anoLetivo.P1DataInicio, anoLetivo.P1DataFim, New List(Of DTODisciplinasTurma)({newDisciplinaAvaliar}), 1, idTurma, False)
                Dim dtFaltas2P As DataTable = New EnsinoSecundario.FaltasService().DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer)({nMatriculaId}), anoLetivo.P2DataInicio, anoLetivo.P2DataFim, New List(Of DTODisciplinasTurma)({newDisciplinaAvaliar}), 2, idTurma, False)
                Dim dtFaltas3P As DataTable = New EnsinoSecundario.FaltasService().DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer)({nMatriculaId}), anoLetivo.P3DataInicio, anoLetivo.P3DataFim, New List(Of DTODisciplinasTurma)({newDisciplinaAvaliar}), 3, idTurma, False)

                ' Picks the term 1 assessment of this student and discipline from the preloaded
                ' list; Find returns the first match or Nothing, and the term is matched as the
                ' string "1".
                Dim avaliacao1 As Avaliacoes.V3.Avaliacao = colAvaliacoes.Find(Function(x)
                                                                                   Return x.Disciplina = nDisciplinaId And
                                                                                       x.Aluno = nAlunoComId And
                                                                                       x.Momento = "1"
                                                                               End Function)
                Dim avaliacao2 As Avaliacoes.V3.Avaliacao = colAvaliacoes.Find(Function(x)
                                                                                   Return x.Disciplina = nDisciplinaId And
                                                                                       x.Aluno = nAlunoComId And
                                                                                       x.Momento = "2"
                                                                               End Function)
                Dim avaliacao3 As Avaliacoes.V3.Avaliacao = colAvaliacoes.Find(Function(x)
                                                                                   Return x.Disciplina = nDisciplinaId And
                                                                                       x.Aluno = nAlunoComId And
                                                                                       x.Momento = "3"
                                                                               End Function)

                ' The discipline entry starts with only identity fields; grade and absence fields
                ' are filled per term below and stay at their defaults when a term has no data.
                Dim disciplinaParaAvaliar As New DisciplinaAvaliar With {
                    .DisciplinaId = nDisciplinaId,
                    .GrupoId = nGrupoId,
                    .Disciplina = sDisciplinaNomeExtenso,
                    .Componente = sComponente
                }

                ' Splits the term 1 absence table by absence type for this enrolment; the type
                ' meanings are set out in the comment in GetAluno.
                Dim rFaltasJust As DataRow() = dtFaltas.Select($"Fk_Matricula = {nMatriculaId} AND Fk_TipoFalta = 4")
                Dim rFaltasInjust As DataRow() = dtFaltas.Select($"Fk_Matricula = {nMatriculaId} AND Fk_TipoFalta = 1")

                ' Only the first matching row's Faltas column is read. Its value is used as the
                ' term total, with 0 if the column cannot be read.
                If rFaltasJust.Length > 0 Then
                    disciplinaParaAvaliar.FJ1 = rFaltasJust.FirstOrDefault.Try("Faltas", 0)
                End If

                If rFaltasInjust.Length > 0 Then
                    disciplinaParaAvaliar.FI1 = rFaltasInjust.FirstOrDefault.Try("Faltas", 0)
                End If

                ' When a term 1 assessment exists, the note and the assessment id are copied. The
                ' id is what SaveAvaliacaoAluno later sends back as Id for term 1.
                If avaliacao1 IsNot Nothing Then
                    Dim actividade1 As Avaliacao.ActividadeParaAvaliacao = avaliacao1.Actividade.FromJson(Of Avaliacao.ActividadeParaAvaliacao)
                    disciplinaParaAvaliar.CT1 = avaliacao1.NotaValor
                    disciplinaParaAvaliar.AvaliacaoId1 = avaliacao1.Id
                    If actividade1 IsNot Nothing Then
                        ' The Actividade field holds a JSON object deserialised with ServiceStack.
                        ' Its numeric CPP and MAC parts are turned into strings through the shared
                        ' ChangeFromDoubleToString helper, so the view holds the same string form
                        ' on every term.
                        disciplinaParaAvaliar.CPP1 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade1.CPP)
                        ' CT1 gets the same NotaValor already assigned above, so it matches
                        ' whether or not the activity JSON could be read.
                        disciplinaParaAvaliar.CT1 = avaliacao1.NotaValor
                        disciplinaParaAvaliar.MAC1 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade1.MAC)
                    End If
                End If

                ' Term 2 repeats the term 1 steps against the table fetched with the term 2 dates.
                Dim rFaltasJust2P As DataRow() = dtFaltas2P.Select($"Fk_Matricula = {nMatriculaId} AND Fk_TipoFalta = 4")
                Dim rFaltasInjust2P As DataRow() = dtFaltas2P.Select($"Fk_Matricula = {nMatriculaId} AND Fk_TipoFalta = 1")

                If rFaltasJust2P.Length > 0 Then
                    disciplinaParaAvaliar.FJ2 = rFaltasJust2P.FirstOrDefault.Try("Faltas", 0)
                End If

                If rFaltasInjust2P.Length > 0 Then
                    disciplinaParaAvaliar.FI2 = rFaltasInjust2P.FirstOrDefault.Try("Faltas", 0)
                End If

                ' Term 2 copies the note, the assessment id and the CPP and MAC components,
                ' exactly as term 1 does.
                If avaliacao2 IsNot Nothing Then
                    Dim actividade2 As Avaliacao.ActividadeParaAvaliacao = avaliacao2.Actividade.FromJson(Of Avaliacao.ActividadeParaAvaliacao)
                    disciplinaParaAvaliar.CT2 = avaliacao2.NotaValor
                    disciplinaParaAvaliar.AvaliacaoId2 = avaliacao2.Id

                    If actividade2 IsNot Nothing Then
                        disciplinaParaAvaliar.CPP2 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade2.CPP)
                        disciplinaParaAvaliar.CT2 = avaliacao2.NotaValor
                        disciplinaParaAvaliar.MAC2 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade2.MAC)
                    End If
                End If
                ' Term 3 absences come from the table fetched with the term 3 dates, filtered the
                ' same way as the earlier terms.
                Dim rFaltasJust3P As DataRow() = dtFaltas3P.Select($"Fk_Matricula = {nMatriculaId} AND Fk_TipoFalta = 4")
                Dim rFaltasInjust3P As DataRow() = dtFaltas3P.Select($"Fk_Matricula = {nMatriculaId} AND Fk_TipoFalta = 1")

                If rFaltasJust3P.Length > 0 Then
                    disciplinaParaAvaliar.FJ3 = rFaltasJust3P.FirstOrDefault.Try("Faltas", 0)
                End If

                If rFaltasInjust3P.Length > 0 Then
                    disciplinaParaAvaliar.FI3 = rFaltasInjust3P.FirstOrDefault.Try("Faltas", 0)
                End If

                ' Only term 3 carries the extra CAP, CPE, CR and CF components. SaveAvaliacaoAluno
                ' likewise writes those four only for Momento "3".
                If avaliacao3 IsNot Nothing Then
                    Dim actividade3 As Avaliacao.ActividadeParaAvaliacao = avaliacao3.Actividade.FromJson(Of Avaliacao.ActividadeParaAvaliacao)
                    disciplinaParaAvaliar.CT3 = avaliacao3.NotaValor
                    disciplinaParaAvaliar.AvaliacaoId3 = avaliacao3.Id
                    If actividade3 IsNot Nothing Then
                        disciplinaParaAvaliar.CPP3 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade3.CPP)
                        disciplinaParaAvaliar.CT3 = avaliacao3.NotaValor
                        disciplinaParaAvaliar.MAC3 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade3.MAC)
                        ' Each extra component goes through the same double-to-string helper as
                        ' CPP and MAC, so all component fields share one format.
                        disciplinaParaAvaliar.CAP3 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade3.CAP)
                        disciplinaParaAvaliar.CPE3 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade3.CPE)
                        disciplinaParaAvaliar.CR3 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade3.CR)
                        disciplinaParaAvaliar.CF3 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade3.CF)
                    End If
                End If
                ' The discipline is added even when no term had assessments or absences, so every
                ' curriculum discipline of the student appears in the view.
                tempAluno.Disciplinas.Add(disciplinaParaAvaliar)
            Next
            ' The student is added after all of its discipline rows are processed, so the list is
            ' complete only when the outer loop ends.
            alunosAvaliacao.Add(tempAluno)
        Next

        Return alunosAvaliacao
    End Function

    ''' <summary>
    ''' Finds a student's assessment view for a school year without knowing the class. The class is
    ''' taken from the query result and the rest is delegated to the DataTable overload.
    ''' </summary>
    Public Overrides Function GetAluno(idAluno As Integer, ano As Integer) As AlunoAvaliar
        ' Same column list and joins as the class query, plus Pk_Turma so the class can be read
        ' back. Rows are limited to the given year and student, and rows whose situation id is 7
        ' are left out.
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(
                                                    $"DISTINCT {DALENSINOBASICO.Matricula.Columns.Pk_Matricula}",
                                                    DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
                                                    DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma,
                                                    DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula,
                                                    DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula,
                                                    DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina,
                                                    DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                                                    DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                                    DALENSINOBASICO.MatrizCurricular.Columns.Categoria,
                                                    DALENSINOBASICO.Turma.Columns.Pk_Turma,
                                                    DALENSINOBASICO.Matricula.Columns.Cei,
                                                    DALENSINOBASICO.Matricula.Columns.AlunoComNEE) _
                                            .From(DALENSINOBASICO.Turma.Schema) _
                                            .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                                            .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                            .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                            .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                            .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                                            .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(ano) _
                                            .And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                                            .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7) _
                                            .ExecuteDataSet.Tables(0)


        ' idTurma stays 0 when nothing matched; the DataTable overload then returns an empty
        ' AlunoAvaliar before the class id is used.
        Dim idTurma As Integer = 0
        If dt.Rows.Count > 0 Then
            idTurma = dt.Rows(0).Try(DALENSINOBASICO.Turma.Columns.Pk_Turma, 0)
        End If

        ' When the student has rows in more than one class of the year, the class comes from the
        ' first row, but all returned rows are still passed on.
        Return Me.GetAluno(dt, idAluno, idTurma)
    End Function

    ''' <summary>
    ''' Same as the two-argument overload, but the class is given and filtered on directly. This
    ''' query has no situation filter, so any enrolment situation is included.
    ''' </summary>
    Public Overrides Function GetAluno(idAluno As Integer, ano As Integer, idTurma As Integer) As AlunoAvaliar
        ' Rows are limited to year, student and class, so each row is one discipline of that
        ' student's enrolment in the class.
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(
                                                    $"DISTINCT {DALENSINOBASICO.Matricula.Columns.Pk_Matricula}",
                                                    DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
                                                    DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma,
                                                    DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula,
                                                    DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula,
                                                    DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina,
                                                    DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                                                    DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                                    DALENSINOBASICO.MatrizCurricular.Columns.Categoria,
                                                    DALENSINOBASICO.Turma.Columns.Pk_Turma,
                                                    DALENSINOBASICO.Matricula.Columns.Cei,
                                                    DALENSINOBASICO.Matricula.Columns.AlunoComNEE) _
                                            .From(DALENSINOBASICO.Turma.Schema) _
                                            .InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn) _
                                            .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn) _
                                            .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                            .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
                                            .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                            .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
                                            .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(ano) _
                                            .And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                                                .And(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
                                            .ExecuteDataSet.Tables(0)

        ' Passes the given idTurma rather than a value read from the rows; assessments and
        ' absences are therefore fetched for that class.
        Return Me.GetAluno(dt, idAluno, idTurma)
    End Function

    ''' <summary>
    ''' Builds one AlunoAvaliar from the rows of one student. Each row is one discipline, and it
    ''' must contain the enrolment, curriculum and Pk_Turma columns selected by the GetAluno
    ''' queries. Unlike GetAlunosDaTurma, it loads name and process number through the identity
    ''' record of idAluno and sets ProfessorId to 0.
    ''' </summary>
    Friend Overrides Function GetAluno(dt As System.Data.DataTable, idAluno As Integer, idTurma As Integer) As AlunoAvaliar
        Dim aId As Integer = idAluno

        ' An empty table gives a new, blank AlunoAvaliar rather than Nothing, so callers cannot
        ' use Nothing to detect a missing student.
        If dt.Rows.Count = 0 Then Return New AlunoAvaliar

        Dim hSituacaes As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(dt.Distinct(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula))
        ' Loads the student's identity record by key; its NumeroProcesso and Nome fill the result
        ' directly.
        Dim aluno As New DALIDENT.IdentAluno(aId)

        Dim turma As New DALENSINOBASICO.Turma(idTurma)

        ' Assessments are requested per distinct discipline of the student's rows and for idTurma,
        ' so only that class's assessments are matched.
        Dim colDisciplinasTurma As List(Of Integer) = dt.Distinct(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina)

        Dim apiAvaliacao As New Avaliacoes.V3.API("", MilaLia.Core.[Shared].AppItem.Inovar)

        Dim colAvaliacoes As New List(Of Avaliacoes.V3.Avaliacao)

        ' Each API call returns the whole class's assessments for one discipline, so the Find
        ' calls below filter them down to this student.
        For Each nDisciplinaTurma As Integer In colDisciplinasTurma
            colAvaliacoes.AddRange(apiAvaliacao.ListarAvaliacoesDaTurmaEDisciplina(idTurma, nDisciplinaTurma))
        Next

        'Faltas
        Dim anoLetivo As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, turma.AnoLectivo)


        ' Enrolment values come from the first row. The same enrolment id is used for every
        ' discipline's absence query and is written into MatriculaId.
        Dim nMatriculaId As Integer = dt.Rows(0).Try(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0)
        Dim nNumeroOrdemTurma As Integer = dt.Rows(0).Try(DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma, 0)
        Dim nSituacaoId As Integer = dt.Rows(0).Try(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula, 0)
        Dim dtData As Date = dt.Rows(0).Try(Of Date)(DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula, New Date(1900, 1, 1))
        ' Name and process number come from the identity record, not from the table, so they are
        ' filled even when the rows lack identity columns.
        Dim nProcesso As Integer = aluno.NumeroProcesso
        Dim sNome As String = aluno.Nome
        Dim bIsCEIouNEE As Boolean = dt.Rows(0).Try(Of Boolean)(DALENSINOBASICO.Matricula.Columns.Cei, False) OrElse dt.Rows(0).Try(Of Boolean)(DALENSINOBASICO.Matricula.Columns.AlunoComNEE, False)

        ' SituacaoTexto relies on the situation lookup built from this same table; ProfessorId is
        ' 0 because no teacher is known on this path.
        Dim tempAluno As New AlunoAvaliar With {
                .AlunoId = aId,
                .CEIOuNEE = bIsCEIouNEE,
                .DataSituacao = dtData,
                .Nome = sNome,
                .NumOrdem = nNumeroOrdemTurma,
                .Processo = nProcesso,
                .SituacaoId = nSituacaoId,
                .SituacaoTexto = hSituacaes(nSituacaoId).Abreviatura,
                .TurmaId = turma.Pk_Turma,
                .AnoLetivo = turma.AnoLectivo,
                .NivelId = turma.Fk_Ano,
                .ProfessorId = 0,
                .MatriculaId = nMatriculaId
                }

        ' One DisciplinaAvaliar per row; a row repeated for the same discipline would add that
        ' discipline twice.
        For Each rDisciplina As DataRow In dt.Rows
            Dim nDisciplinaId As Integer = rDisciplina.Try(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)
            Dim sDisciplinaNomeExtenso As String = rDisciplina.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
            Dim nGrupoId As Integer = rDisciplina.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            Dim sComponente As String = rDisciplina.Try(DALENSINOBASICO.MatrizCurricular.Columns.Categoria)
            ' Only the discipline id and group id matter to the absence service here; the
            ' remaining constructor arguments are neutral zeros, empty strings and False.
            Dim newDisciplinaAvaliar As New DTODisciplinasTurma(nDisciplinaId, 0, 0, 0, nGrupoId, "", "", 0, "", 0, 0, 0.0, False, "", 0, False, 0, 0.0)
            ' Three absence calls per discipline, one for each term window of the school year
            ' record, each scoped to this one enrolment and class.
            Dim dtFaltas As DataTable = New EnsinoSecundario.FaltasService().DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer)({nMatriculaId}), anoLetivo.P1DataInicio, anoLetivo.P1DataFim, New List(Of DTODisciplinasTurma)({newDisciplinaAvaliar}), 1, idTurma, False)
            Dim dtFaltas2P As DataTable = New EnsinoSecundario.FaltasService().DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer)({nMatriculaId}), anoLetivo.P2DataInicio, anoLetivo.P2DataFim, New List(Of DTODisciplinasTurma)({newDisciplinaAvaliar}), 2, idTurma, False)
            Dim dtFaltas3P As DataTable = New EnsinoSecundario.FaltasService().DaListaNumeroFaltasPorPeriodoSecundario(New List(Of Integer)({nMatriculaId}), anoLetivo.P3DataInicio, anoLetivo.P3DataFim, New List(Of DTODisciplinasTurma)({newDisciplinaAvaliar}), 3, idTurma, False)


            ' Term matching uses aId and the string moment; Find returns Nothing when the term has
            ' no assessment yet, and that leaves the term fields empty.
            Dim avaliacao1 As Avaliacoes.V3.Avaliacao = colAvaliacoes.Find(Function(x)
                                                                               Return x.Disciplina = nDisciplinaId And
                                                                                   x.Aluno = aId And
                                                                                   x.Momento = "1"
                                                                           End Function)
            Dim avaliacao2 As Avaliacoes.V3.Avaliacao = colAvaliacoes.Find(Function(x)
                                                                               Return x.Disciplina = nDisciplinaId And
                                                                                   x.Aluno = aId And
                                                                                   x.Momento = "2"
                                                                           End Function)
            Dim avaliacao3 As Avaliacoes.V3.Avaliacao = colAvaliacoes.Find(Function(x)
                                                                               Return x.Disciplina = nDisciplinaId And
                                                                                   x.Aluno = aId And
                                                                                   x.Momento = "3"
                                                                           End Function)

            Dim disciplinaParaAvaliar As New DisciplinaAvaliar With {
                    .DisciplinaId = nDisciplinaId,
                    .GrupoId = nGrupoId,
                    .Disciplina = sDisciplinaNomeExtenso,
                    .Componente = sComponente
                }

            Dim rFaltasJust As DataRow() = dtFaltas.Select($"Fk_Matricula = {nMatriculaId} AND Fk_TipoFalta = 4")
            ' For term 1, only absence type 1 counts as unjustified, as in terms 2 and 3
            ' below and every term in GetAlunosDaTurma. Type 4 is the
            ' justified count everywhere.
            Dim rFaltasInjust As DataRow() = dtFaltas.Select($"Fk_Matricula = {nMatriculaId} AND Fk_TipoFalta = 1")
            ' Only the first matching row's Faltas value is taken, defaulting to 0 if the column
            ' cannot be read; with no row the field keeps its default.
            If rFaltasJust.Count > 0 Then
                disciplinaParaAvaliar.FJ1 = rFaltasJust.FirstOrDefault.Try("Faltas", 0)
            End If

            If rFaltasInjust.Count > 0 Then
                disciplinaParaAvaliar.FI1 = rFaltasInjust.FirstOrDefault.Try("Faltas", 0)
            End If

            ' AvaliacaoId1 is copied so that a save of this object sends the existing id for term
            ' 1.
            If avaliacao1 IsNot Nothing Then
                Dim actividade1 As Avaliacao.ActividadeParaAvaliacao = avaliacao1.Actividade.FromJson(Of Avaliacao.ActividadeParaAvaliacao)
                disciplinaParaAvaliar.AvaliacaoId1 = avaliacao1.Id
                disciplinaParaAvaliar.CT1 = avaliacao1.NotaValor
                If actividade1 IsNot Nothing Then
                    disciplinaParaAvaliar.CPP1 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade1.CPP)
                    disciplinaParaAvaliar.MAC1 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade1.MAC)
                End If
            End If

            ' Term 2 absences are filtered from the table fetched for the term 2 window.
            Dim rFaltasJust2P As DataRow() = dtFaltas2P.Select($"Fk_Matricula = {nMatriculaId} AND Fk_TipoFalta = 4")
            Dim rFaltasInjust2P As DataRow() = dtFaltas2P.Select($"Fk_Matricula = {nMatriculaId} AND Fk_TipoFalta = 1")

            If rFaltasJust2P.Count > 0 Then
                disciplinaParaAvaliar.FJ2 = rFaltasJust2P.FirstOrDefault.Try("Faltas", 0)
            End If

            If rFaltasInjust2P.Count > 0 Then
                disciplinaParaAvaliar.FI2 = rFaltasInjust2P.FirstOrDefault.Try("Faltas", 0)
            End If

            If avaliacao2 IsNot Nothing Then
                Dim actividade2 As Avaliacao.ActividadeParaAvaliacao = avaliacao2.Actividade.FromJson(Of Avaliacao.ActividadeParaAvaliacao)
                disciplinaParaAvaliar.AvaliacaoId2 = avaliacao2.Id
                disciplinaParaAvaliar.CT2 = avaliacao2.NotaValor

                If actividade2 IsNot Nothing Then
                    disciplinaParaAvaliar.CPP2 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade2.CPP)
                    disciplinaParaAvaliar.MAC2 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade2.MAC)
                End If
            End If

            ' Term 3 absences are filtered from the table fetched for the term 3 window.
            Dim rFaltasJust3P As DataRow() = dtFaltas3P.Select($"Fk_Matricula = {nMatriculaId} AND Fk_TipoFalta = 4")
            Dim rFaltasInjust3P As DataRow() = dtFaltas3P.Select($"Fk_Matricula = {nMatriculaId} AND Fk_TipoFalta = 1")
            If rFaltasJust3P.Count > 0 Then
                disciplinaParaAvaliar.FJ3 = rFaltasJust3P.FirstOrDefault.Try("Faltas", 0)
            End If

            If rFaltasInjust3P.Count > 0 Then
                disciplinaParaAvaliar.FI3 = rFaltasInjust3P.FirstOrDefault.Try("Faltas", 0)
            End If

            ' Term 3 also reads CAP, CPE, CR and CF from the activity JSON, mirroring what
            ' SaveAvaliacaoAluno writes for Momento "3".
            If avaliacao3 IsNot Nothing Then
                Dim actividade3 As Avaliacao.ActividadeParaAvaliacao = avaliacao3.Actividade.FromJson(Of Avaliacao.ActividadeParaAvaliacao)
                disciplinaParaAvaliar.AvaliacaoId3 = avaliacao3.Id
                disciplinaParaAvaliar.CT3 = avaliacao3.NotaValor
                If actividade3 IsNot Nothing Then
                    disciplinaParaAvaliar.CPP3 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade3.CPP)
                    disciplinaParaAvaliar.MAC3 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade3.MAC)
                    disciplinaParaAvaliar.CAP3 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade3.CAP)
                    disciplinaParaAvaliar.CPE3 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade3.CPE)
                    disciplinaParaAvaliar.CR3 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade3.CR)
                    disciplinaParaAvaliar.CF3 = AvaliacaoBase(Of Avaliacao.PorAlunoEPeriodos, Avaliacao.ActividadeParaAvaliacao, Avaliacao.AvaliacaoDisciplina).ChangeFromDoubleToString(actividade3.CF)
                End If
            End If
            ' Disciplines without assessments or absences are still added, so the view lists every
            ' discipline in the rows.
            tempAluno.Disciplinas.Add(disciplinaParaAvaliar)
        Next
        Return tempAluno
    End Function

    ''' <summary>
    ''' Writes the student's grades back as three assessment records per discipline, one per term.
    ''' Each call's returned id is stored in the matching AvaliacaoId field of the discipline. The
    ''' argument object is therefore changed in place, and the same object can be saved again with
    ''' the ids filled.
    ''' </summary>
    Public Overrides Sub SaveAvaliacaoAluno(aval As AlunoAvaliar, user As String, ip As String)
        ' Unlike the loaders, the API is built with a value derived from user, ip and 255, tying
        ' the writes to the calling user.
        Dim api As New Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), MilaLia.Core.[Shared].AppItem.Inovar)
        ' One iteration per discipline makes three GravarAvaliacao calls, so a student with five
        ' disciplines causes fifteen calls.
        For Each disciplina As DisciplinaAvaliar In aval.Disciplinas
            ' The fields set here are shared by all three terms; the loop body below overwrites
            ' only Actividade, notes, Momento and Id between calls, reusing one object.
            Dim oAvaliacao As New Avaliacoes.V3.Avaliacao With {
                .Aluno = aval.AlunoId,
                .Ano = aval.NivelId,
                .AnoLectivo = aval.AnoLetivo,
                .Disciplina = disciplina.DisciplinaId,
                .Turma = aval.TurmaId,
                .Professor = aval.ProfessorId,
                .AplicacaoOrigem = MilaLia.Core.[Shared].AppItem.Inovar,
                .Matricula = aval.MatriculaId.ToString()
            }
            ' Terms 1 and 2 serialise only MAC, CPP and the group id into the activity JSON, the
            ' same parts the loaders read back for those terms.
            oAvaliacao.Actividade = (New Avaliacao.ActividadeParaAvaliacao With {
                .MAC = disciplina.MAC1,
                .CPP = disciplina.CPP1,
                .GrupoOpcaoDisciplinarId = disciplina.GrupoId
            }).ToJson()
            ' The grade string goes into both NotaValor and NotaDescricao.
            oAvaliacao.NotaValor = disciplina.CT1
            oAvaliacao.NotaDescricao = disciplina.CT1
            oAvaliacao.Momento = "1"
            oAvaliacao.Id = disciplina.AvaliacaoId1
            ' Id carries the id from the last load, or whatever the caller set; the returned id
            ' replaces it on the discipline.
            disciplina.AvaliacaoId1 = api.GravarAvaliacao(oAvaliacao)

            ' Each term rebuilds Actividade from scratch, so no component from the previous term
            ' leaks into this one.
            oAvaliacao.Actividade = (New Avaliacao.ActividadeParaAvaliacao With {
                .MAC = disciplina.MAC2,
                .CPP = disciplina.CPP2,
                .GrupoOpcaoDisciplinarId = disciplina.GrupoId
            }).ToJson()
            oAvaliacao.NotaValor = disciplina.CT2
            oAvaliacao.NotaDescricao = disciplina.CT2
            oAvaliacao.Momento = "2"
            oAvaliacao.Id = disciplina.AvaliacaoId2
            disciplina.AvaliacaoId2 = api.GravarAvaliacao(oAvaliacao)

            ' Only term 3 includes CAP, CPE, CF and CR; the loaders read these four back only for
            ' Momento "3".
            oAvaliacao.Actividade = (New Avaliacao.ActividadeParaAvaliacao With {
                .MAC = disciplina.MAC3,
                .CPP = disciplina.CPP3,
                .CAP = disciplina.CAP3,
                .CPE = disciplina.CPE3,
                .CF = disciplina.CF3,
                .CR = disciplina.CR3,
                .GrupoOpcaoDisciplinarId = disciplina.GrupoId
            }).ToJson()
            oAvaliacao.NotaValor = disciplina.CT3
            oAvaliacao.NotaDescricao = disciplina.CT3
            oAvaliacao.Momento = "3"
            oAvaliacao.Id = disciplina.AvaliacaoId3
            ' The term 3 id is written back last. An exception in an earlier call leaves the later
            ' ids unchanged.
            disciplina.AvaliacaoId3 = api.GravarAvaliacao(oAvaliacao)
        Next
    End Sub
End Class
End Namespace
