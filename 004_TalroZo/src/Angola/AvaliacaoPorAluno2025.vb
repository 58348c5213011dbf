' Loads and saves per-discipline assessment records for students of a class. Enrolment rows come
' from one joined query over class, enrolment, enrolment line, shift offer, curricular offer,
' curricular matrix and discipline, giving one row per enrolment and discipline. For each row,
' assessments fetched from V3.API are matched in memory by discipline, student and moment "1", "2"
' or "3". Absence counts come from FaltasService for each of the three periods, using the dates of
' the school-year record. The two public GetAluno overloads only select rows and pass them to the
' Friend GetAluno, which shares its per-discipline mapping with GetAlunosDaTurma.
' SaveAvaliacaoAluno reverses that mapping, writing three moments per discipline.
Imports InovarDal
Imports MilaLia.Avaliacoes
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoSecundario
Imports ServiceStack.Text
Imports ServiceStack

Namespace Angola
    ''' <summary>
    ''' Overrides the loading and saving members of AvaliacaoPorAlunoBase and declares no fields, so
    ''' every call builds its own queries, API client and services from its arguments.
    ''' </summary>
    Public Class AvaliacaoPorAluno2025
        Inherits AvaliacaoPorAlunoBase

        ''' <summary>
        ''' Returns one AlunoAvaliar per distinct student id found among the class's enrolment rows.
        ''' Each one holds one DisciplinaAvaliar per row of that student. idProf is not used in any
        ''' query and is only copied into ProfessorId on each result.
        ''' </summary>
        Public Overrides Function GetAlunosDaTurma(idTurma As Integer, idProf As Integer) As List(Of AlunoAvaliar)
            ' The class record supplies Pk_Turma, AnoLectivo and Fk_Ano for every result, and also
            ' the year used to look up the period dates further down.
            Dim turma = New GalmelioDal.DALENSINOBASICO.Turma(idTurma)

            Dim dtDadosMatriculas As DataTable
            ' DISTINCT applies to the whole column list, so rows repeated by the joins collapse to
            ' one per enrolment and discipline. The enrolment columns repeat on each of a
            ' student's rows, so a student with three disciplines yields three rows carrying the
            ' same Pk_Matricula.
            dtDadosMatriculas =
                DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula,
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
                        .Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
                        .ExecuteDataSet().Tables(0)

            ' These distinct student ids drive both the IN filter of the identity query and the
            ' outer loop, so the results follow the order of this list.
            Dim alunos = DataTables.Distinct(dtDadosMatriculas, DALENSINOBASICO.Matricula.Columns.Fk_Aluno)

            ' Situation ids are collected once for the whole class, so a single HashSituacao call
            ' serves the SituacaoTexto lookup of every student.
            Dim situacaoIds = DataTables.Distinct(dtDadosMatriculas, DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula)
            Dim hsSituacao = EnsinoBasico.UtilService.HashSituacao(situacaoIds)

            Dim dtAlunos As DataTable
            ' A second query against the identity data fetches names and process numbers only for
            ' the ids found in the class query.
            dtAlunos =
                DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno,
                                   DALIDENT.IdentAluno.Columns.Nome,
                                   DALIDENT.IdentAluno.Columns.NumeroProcesso) _
                        .From(DALIDENT.IdentAluno.Schema) _
                        .Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(alunos) _
                        .ExecuteDataSet().Tables(0)

            Dim disciplinas = DataTables.Distinct(dtDadosMatriculas, DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina)

            ' The client is built with an empty first argument, whereas SaveAvaliacaoAluno passes
            ' the result of BuildBySubSonic. Here it is used only to list assessments.
            Dim dadosAvaliacao As New V3.API("", AppItem.Alunos)

            ' Makes one API call per discipline and gathers every assessment of the class into a
            ' single list. That list is then searched with Find for each student and discipline,
            ' so the work grows with students × disciplines × assessments.
            Dim avaliacoes As New List(Of V3.Avaliacao)
            For Each d In disciplinas
                avaliacoes.AddRange(dadosAvaliacao.ListarAvaliacoesDaTurmaEDisciplina(idTurma, d))
            Next

            ' The school-year record is found by matching its Ano column to the class's
            ' AnoLectivo. Its P1, P2 and P3 start and end dates bound the three absence queries.
            Dim anoLectivo As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, turma.AnoLectivo)

            Dim alunosAvaliar As New List(Of AlunoAvaliar)
            For Each idAluno In alunos

                ' The DataTable.Select filters are built by joining the integer id into the
                ' expression text, which gives, for example, "Pk_IdentAluno = 42".
                Dim rowAluno = dtAlunos.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " = " & idAluno)
                Dim rowsAlunoDisciplina() = dtDadosMatriculas.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " = " & idAluno)

                If rowsAlunoDisciplina.Count = 0 Then Continue For

                ' Enrolment fields are read from the student's first row only, because they repeat
                ' across the discipline rows. If a student had two enrolments in the class, the
                ' first row's enrolment id would be used for the id and for every absence query.
                ' The second argument of Try is the fallback value.
                Dim idMatricula = rowsAlunoDisciplina.First.Try(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0)
                Dim idAlunoMat = rowsAlunoDisciplina.First.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)
                Dim nOrdemTurma = rowsAlunoDisciplina.First.Try(DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma, 0)
                Dim situcaoAluno = rowsAlunoDisciplina.First.Try(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula, 0)
                Dim dtSituacao = rowsAlunoDisciplina.First.Try(DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula, #1/1/1900#)
                ' rowAluno.First throws if the identity query returned no row for this id.
                Dim numProcesso = rowAluno.First.Try(DALIDENT.IdentAluno.Columns.NumeroProcesso, 0)
                Dim nome = rowAluno.First.Try(DALIDENT.IdentAluno.Columns.Nome, "")
                ' The flag is True if either column is True. For example, Cei False with
                ' AlunoComNEE True gives True. OrElse skips reading AlunoComNEE once Cei is True.
                Dim ceeoucom = rowsAlunoDisciplina.First.Try(DALENSINOBASICO.Matricula.Columns.Cei, False) OrElse rowsAlunoDisciplina.First.Try(DALENSINOBASICO.Matricula.Columns.AlunoComNEE, False)

                Dim avaliar = New AlunoAvaliar With {
                    .AlunoId = idAlunoMat,
                    .CEIOuNEE = ceeoucom,
                    .DataSituacao = dtSituacao,
                    .Nome = nome,
                    .NumOrdem = nOrdemTurma,
                    .Processo = numProcesso,
                    .SituacaoId = situcaoAluno,
                    .SituacaoTexto = (hsSituacao(situcaoAluno).Abreviatura),
                    .TurmaId = turma.Pk_Turma,
                    .AnoLetivo = turma.AnoLectivo,
                    .NivelId = turma.Fk_Ano,
                    .ProfessorId = idProf,
                    .MatriculaId = idMatricula
                }

                ' Each enrolment row of the student becomes one DisciplinaAvaliar, appended in row
                ' order.
                For Each li In rowsAlunoDisciplina
                    Dim idDisciplina = li.Try(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)
                    ' Name and category are read with no fallback, unlike the numeric columns.
                    Dim disciplina = li.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
                    Dim disciplinaOpcao = li.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                    Dim componente = li.Try(DALENSINOBASICO.MatrizCurricular.Columns.Categoria)

                    ' The DTO exists only to hand the discipline id and option group to
                    ' FaltasService. Its other constructor arguments are zero, blank or False.
                    Dim disc As New DTODisciplinasTurma(idDisciplina, 0, 0, 0, disciplinaOpcao, "", "", 0, "", 0, 0, 0.0, False, "", 0, False, 0, 0.0)

                    ' Makes three service calls per discipline, one per period, each numbered 1, 2
                    ' or 3 with that period's dates and limited to this one enrolment. A class of
                    ' 30 students with 10 disciplines each therefore makes 900 calls.
                    Dim dtFaltas1 = (New FaltasService).DaListaNumeroFaltasPorPeriodoSecundario({idMatricula}.ToList(), anoLectivo.P1DataInicio, anoLectivo.P1DataFim, {disc}.ToList(), 1, idTurma, False)
                    Dim dtFaltas2 = (New FaltasService).DaListaNumeroFaltasPorPeriodoSecundario({idMatricula}.ToList(), anoLectivo.P2DataInicio, anoLectivo.P2DataFim, {disc}.ToList(), 2, idTurma, False)
                    Dim dtFaltas3 = (New FaltasService).DaListaNumeroFaltasPorPeriodoSecundario({idMatricula}.ToList(), anoLectivo.P3DataInicio, anoLectivo.P3DataFim, {disc}.ToList(), 3, idTurma, False)

                    ' Find returns the first match in list order, or Nothing. Momento is compared
                    ' as the string "1", "2" or "3", and period n of absences pairs with moment n.
                    Dim av1 = avaliacoes.Find(Function(x) x.Disciplina = idDisciplina And x.Aluno = idAlunoMat And x.Momento = "1")
                    Dim av2 = avaliacoes.Find(Function(x) x.Disciplina = idDisciplina And x.Aluno = idAlunoMat And x.Momento = "2")
                    Dim av3 = avaliacoes.Find(Function(x) x.Disciplina = idDisciplina And x.Aluno = idAlunoMat And x.Momento = "3")

                    ' Fields left unset here keep their defaults whenever no absence row or
                    ' assessment is found below.
                    Dim disc2 As New DisciplinaAvaliar With {.DisciplinaId = idDisciplina, .GrupoId = disciplinaOpcao, .Disciplina = disciplina, .Componente = componente}

                    ' Absence type 4 fills the FJ fields and types 1 and 3 fill the FI fields.
                    ' FJ takes the first matching row's Faltas count and FI adds up the counts of its
                    ' rows. When no row matches, the field keeps its default.
                    Dim dtFal1 = dtFaltas1.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 4")
                    Dim dtFal2 = dtFaltas1.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta IN (1, 3)")

                    If dtFal1.Count > 0 Then disc2.FJ1 = dtFal1.FirstOrDefault.Try("Faltas", 0)
                    ' Worked example: type 1 rows with Faltas 2 and type 3 rows with Faltas 1 give
                    ' FI1 = 3. Type 4 rows with Faltas 2 and then 5 give FJ1 = 2, because only the
                    ' first of them is read.
                    If dtFal2.Count > 0 Then disc2.FI1 = dtFal2.Sum(Function(r) r.Try("Faltas", 0))

                    ' MT1 and AvaliacaoId1 are set even when the Actividade JSON does not
                    ' deserialize. The id travels back to SaveAvaliacaoAluno, which sends it with
                    ' the moment 1 record.
                    If av1 IsNot Nothing Then
                        Dim det = av1.Actividade.FromJson(Of Avaliacao2025.ActividadeParaAvaliacao)

                        disc2.MT1 = av1.NotaValor
                        disc2.AvaliacaoId1 = av1.Id

                        If det IsNot Nothing Then
                            ' ChangeFromDoubleToString is a shared member of AvaliacaoBase closed
                            ' over the 2025 types, so it is called through the full generic type
                            ' name. Only MAC and PT are read for moments 1 and 2.
                            disc2.MAC1 = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.MAC)
                            disc2.PT1 = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.PT)
                        End If
                    End If

                    ' Period 2 reuses the two filter variables with the same type rules, now over
                    ' the period 2 table.
                    dtFal1 = dtFaltas2.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 4")
                    dtFal2 = dtFaltas2.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta IN (1, 3)")

                    If dtFal1.Count > 0 Then disc2.FJ2 = dtFal1.FirstOrDefault.Try("Faltas", 0)
                    If dtFal2.Count > 0 Then disc2.FI2 = dtFal2.Sum(Function(r) r.Try("Faltas", 0))

                    ' Moment 2 mirrors moment 1. PT is assigned before MAC here, but the two
                    ' assignments do not depend on each other.
                    If av2 IsNot Nothing Then
                        Dim det = av2.Actividade.FromJson(Of Avaliacao2025.ActividadeParaAvaliacao)

                        disc2.MT2 = av2.NotaValor
                        disc2.AvaliacaoId2 = av2.Id

                        If det IsNot Nothing Then
                            disc2.PT2 = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.PT)
                            disc2.MAC2 = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.MAC)
                        End If
                    End If

                    dtFal1 = dtFaltas3.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 4")
                    dtFal2 = dtFaltas3.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta IN (1, 3)")

                    If dtFal1.Count > 0 Then disc2.FJ3 = dtFal1.FirstOrDefault.Try("Faltas", 0)
                    If dtFal2.Count > 0 Then disc2.FI3 = dtFal2.Sum(Function(r) r.Try("Faltas", 0))


                    ' Only moment 3 carries MFD, EXA, EXAR and MF, which matches
                    ' SaveAvaliacaoAluno writing those fields into the moment 3 JSON alone.
                    If av3 IsNot Nothing Then
                        Dim det = av3.Actividade.FromJson(Of Avaliacao2025.ActividadeParaAvaliacao)

                        disc2.MT3 = av3.NotaValor
                        disc2.AvaliacaoId3 = av3.Id

                        If det IsNot Nothing Then
                            disc2.MAC3 = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.MAC)
                            disc2.PT3 = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.PT)

                            ' MFD is rounded to two decimals, half away from zero, so 13.456
                            ' becomes 13.46, and MF is taken as stored; GetAluno reads both the
                            ' same way. A blank MFD is passed through unchanged. A non-blank value
                            ' that is not numeric makes CDbl throw.
                            Dim mfd = If(String.IsNullOrWhiteSpace(det.MFD), det.MFD, Math.Round(CDbl(det.MFD), 2, MidpointRounding.AwayFromZero).ToString)

                            ' The MFD value passed to the converter is the already-rounded string,
                            ' not the raw det.MFD.
                            disc2.MFD = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(mfd)
                            disc2.EXA = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.EXA)
                            disc2.EXAR = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.EXAR)

                            disc2.MF = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.MF)
                        End If
                    End If

                    avaliar.Disciplinas.Add(disc2)
                Next

                alunosAvaliar.Add(avaliar)
            Next

            ' Students skipped by the empty-rows check do not appear in the returned list.
            Return alunosAvaliar
        End Function

        ''' <summary>
        ''' Finds the student's enrolment rows in any class of the given school year, leaving out
        ''' rows whose situation id is 7. The class is taken from the first row returned. If no row
        ''' is found, idTurma stays 0 and the Friend overload returns an empty AlunoAvaliar.
        ''' </summary>
        Public Overrides Function GetAluno(idAluno As Integer, ano As Integer) As AlunoAvaliar

            Dim dtDadosMatriculas As DataTable
            ' Same joins as the class listing, plus Pk_Turma in the column list so the class can
            ' be read from the result.
            dtDadosMatriculas =
                DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula,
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
                        .ExecuteDataSet().Tables(0)

            Dim idTurma As Integer = 0

            If dtDadosMatriculas.Rows.Count > 0 Then
                ' If the rows span several classes, the first row's class is used for the
                ' assessment and absence lookups, while every row is still mapped to a discipline.
                idTurma = dtDadosMatriculas.Rows(0).Try(DALENSINOBASICO.Turma.Columns.Pk_Turma, 0)
            End If

            Return GetAluno(dtDadosMatriculas, idAluno, idTurma)

        End Function

        ''' <summary>
        ''' Unlike the overload above, no situation filter applies here. The rows must match the
        ''' school year, the student and the given class together.
        ''' </summary>
        Public Overrides Function GetAluno(idAluno As Integer, ano As Integer, idTurma As Integer) As AlunoAvaliar
            Dim dtDadosMatriculas As DataTable
            dtDadosMatriculas =
                DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula,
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
                        .ExecuteDataSet().Tables(0)

            Return GetAluno(dtDadosMatriculas, idAluno, idTurma)
        End Function

        ''' <summary>
        ''' Shared mapper for both public GetAluno overloads. dt must carry the enrolment,
        ''' discipline, matrix and class columns selected above. With no rows, a default
        ''' AlunoAvaliar is returned and no API or absence calls are made.
        ''' </summary>
        Friend Overrides Function GetAluno(dt As DataTable, idAluno As Integer, idTurma As Integer) As AlunoAvaliar
            If dt.Rows.Count = 0 Then Return New AlunoAvaliar

            Dim situacaoIds = DataTables.Distinct(dt, DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula)
            Dim hsSituacao = EnsinoBasico.UtilService.HashSituacao(situacaoIds)

            ' Name and process number come from loading the identity record by id, not from a
            ' second query as in GetAlunosDaTurma.
            Dim aluno = New DALIDENT.IdentAluno(idAluno)
            Dim turma = New GalmelioDal.DALENSINOBASICO.Turma(idTurma)

            Dim disciplinas = DataTables.Distinct(dt, DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina)

            ' Assessments are listed for the whole class, one call per discipline, and are
            ' filtered to this student only by the Find calls below.
            Dim dadosAvaliacao As New V3.API("", AppItem.Alunos)

            Dim avaliacoes As New List(Of V3.Avaliacao)
            For Each d In disciplinas
                avaliacoes.AddRange(dadosAvaliacao.ListarAvaliacoesDaTurmaEDisciplina(idTurma, d))
            Next

            Dim anoLectivo As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, turma.AnoLectivo)
            ' As in the class listing, the enrolment fields come from the first row because they
            ' repeat on each discipline row.
            Dim idMatricula = dt.Rows(0).Try(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0)
            Dim nOrdemTurma = dt.Rows(0).Try(DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma, 0)
            Dim situcaoAluno = dt.Rows(0).Try(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula, 0)
            Dim dtSituacao = dt.Rows(0).Try(DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula, #1/1/1900#)
            Dim numProcesso = aluno.NumeroProcesso
            Dim nome = aluno.Nome
            Dim ceeoucom = dt.Rows(0).Try(DALENSINOBASICO.Matricula.Columns.Cei, False) OrElse dt.Rows(0).Try(DALENSINOBASICO.Matricula.Columns.AlunoComNEE, False)

            Dim avaliar = New AlunoAvaliar With {
                .AlunoId = idAluno,
                .CEIOuNEE = ceeoucom,
                .DataSituacao = dtSituacao,
                .Nome = nome,
                .NumOrdem = nOrdemTurma,
                .Processo = numProcesso,
                .SituacaoId = situcaoAluno,
                .SituacaoTexto = (hsSituacao(situcaoAluno).Abreviatura),
                .TurmaId = turma.Pk_Turma,
                .AnoLetivo = turma.AnoLectivo,
                .NivelId = turma.Fk_Ano,
                .ProfessorId = 0,
                .MatriculaId = idMatricula
            }

            ' Each row yields one DisciplinaAvaliar. The steps that follow repeat the class
            ' listing's per-discipline mapping, using idAluno instead of the enrolment's student
            ' column.
            For Each li As DataRow In dt.Rows
                Dim idDisciplina = li.Try(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)
                Dim disciplina = li.Try(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
                Dim disciplinaOpcao = li.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim componente = li.Try(DALENSINOBASICO.MatrizCurricular.Columns.Categoria)

                Dim disc As New DTODisciplinasTurma(idDisciplina, 0, 0, 0, disciplinaOpcao, "", "", 0, "", 0, 0, 0.0, False, "", 0, False, 0, 0.0)

                Dim dtFaltas1 = (New FaltasService).DaListaNumeroFaltasPorPeriodoSecundario({idMatricula}.ToList(), anoLectivo.P1DataInicio, anoLectivo.P1DataFim, {disc}.ToList(), 1, idTurma, False)
                Dim dtFaltas2 = (New FaltasService).DaListaNumeroFaltasPorPeriodoSecundario({idMatricula}.ToList(), anoLectivo.P2DataInicio, anoLectivo.P2DataFim, {disc}.ToList(), 2, idTurma, False)
                Dim dtFaltas3 = (New FaltasService).DaListaNumeroFaltasPorPeriodoSecundario({idMatricula}.ToList(), anoLectivo.P3DataInicio, anoLectivo.P3DataFim, {disc}.ToList(), 3, idTurma, False)

                ' Matching uses the idAluno argument. Moment strings "1" to "3" pair with absence
                ' periods 1 to 3.
                Dim av1 = avaliacoes.Find(Function(x) x.Disciplina = idDisciplina And x.Aluno = idAluno And x.Momento = "1")
                Dim av2 = avaliacoes.Find(Function(x) x.Disciplina = idDisciplina And x.Aluno = idAluno And x.Momento = "2")
                Dim av3 = avaliacoes.Find(Function(x) x.Disciplina = idDisciplina And x.Aluno = idAluno And x.Momento = "3")

                Dim disc2 As New DisciplinaAvaliar With {.DisciplinaId = idDisciplina, .GrupoId = disciplinaOpcao, .Disciplina = disciplina, .Componente = componente}

                Dim dtFal1 = dtFaltas1.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 4")
                Dim dtFal2 = dtFaltas1.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta IN (1, 3)")

                If dtFal1.Count > 0 Then disc2.FJ1 = dtFal1.FirstOrDefault.Try("Faltas", 0)
                If dtFal2.Count > 0 Then disc2.FI1 = dtFal2.Sum(Function(r) r.Try("Faltas", 0))

                If av1 IsNot Nothing Then
                    Dim det = av1.Actividade.FromJson(Of Avaliacao2025.ActividadeParaAvaliacao)
                    disc2.AvaliacaoId1 = av1.Id
                    disc2.MT1 = av1.NotaValor

                    If det IsNot Nothing Then
                        disc2.MAC1 = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.MAC)
                        disc2.PT1 = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.PT)
                    End If
                End If

                ' The period 2 absence rows follow the same type 4 and type 1 or 3 split as period
                ' 1.
                dtFal1 = dtFaltas2.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 4")
                dtFal2 = dtFaltas2.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta IN (1, 3)")

                If dtFal1.Count > 0 Then disc2.FJ2 = dtFal1.FirstOrDefault.Try("Faltas", 0)
                If dtFal2.Count > 0 Then disc2.FI2 = dtFal2.Sum(Function(r) r.Try("Faltas", 0))

                If av2 IsNot Nothing Then
                    Dim det = av2.Actividade.FromJson(Of Avaliacao2025.ActividadeParaAvaliacao)
                    disc2.AvaliacaoId2 = av2.Id
                    disc2.MT2 = av2.NotaValor

                    If det IsNot Nothing Then
                        disc2.MAC2 = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.MAC)
                        disc2.PT2 = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.PT)
                    End If
                End If

                dtFal1 = dtFaltas3.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta = 4")
                dtFal2 = dtFaltas3.Select("Fk_Matricula = " & idMatricula & " AND Fk_TipoFalta IN (1, 3)")

                If dtFal1.Count > 0 Then disc2.FJ3 = dtFal1.FirstOrDefault.Try("Faltas", 0)
                If dtFal2.Count > 0 Then disc2.FI3 = dtFal2.Sum(Function(r) r.Try("Faltas", 0))

                ' Moment 3 adds the final-result fields on top of MAC and PT.
                If av3 IsNot Nothing Then
                    Dim det = av3.Actividade.FromJson(Of Avaliacao2025.ActividadeParaAvaliacao)
                    disc2.AvaliacaoId3 = av3.Id
                    disc2.MT3 = av3.NotaValor

                    If det IsNot Nothing Then
                        disc2.MAC3 = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.MAC)
                        disc2.PT3 = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.PT)

                        ' MFD is rounded to two decimals here, so 13.456 becomes 13.46, as in the
                        ' class listing in GetAlunosDaTurma.
                        Dim mfd = If(String.IsNullOrWhiteSpace(det.MFD), det.MFD, Math.Round(CDbl(det.MFD), 2, MidpointRounding.AwayFromZero).ToString)
                        disc2.MFD = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(mfd)
                        disc2.EXA = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.EXA)
                        disc2.EXAR = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.EXAR)
                        ' MF is converted as stored, with no rounding, as in GetAlunosDaTurma.
                        disc2.MF = AvaliacaoBase(Of Avaliacao2025.PorAlunoEPeriodos, Avaliacao2025.ActividadeParaAvaliacao, Avaliacao2025.AvaliacaoDisciplina).ChangeFromDoubleToString(det.MF)
                    End If
                End If

                avaliar.Disciplinas.Add(disc2)
            Next

            Return avaliar
        End Function

        ''' <summary>
        ''' For each discipline, writes three assessment records, moments "1", "2" and "3", through
        ''' one V3.Avaliacao instance. The instance is reused, so every field that varies per moment
        ''' (Actividade, NotaValor, NotaDescricao, Momento, Id) is reassigned before each call. The
        ''' ids returned by GravarAvaliacao are written back into the DisciplinaAvaliar objects of
        ''' aval.
        ''' </summary>
        Public Overrides Sub SaveAvaliacaoAluno(aval As AlunoAvaliar, user As String, ip As String)
            ' Unlike the read paths, the client is built from BuildBySubSonic(user, ip, 255).
            Dim dadosAvaliacao As New V3.API(EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255), AppItem.Alunos)
            For Each disciplina In aval.Disciplinas
                Dim avaliacao As V3.Avaliacao
                ' The fields shared by the three moments are set once per discipline. The
                ' enrolment id is stored as text in Matricula.
                avaliacao = New V3.Avaliacao With {
                    .Aluno = aval.AlunoId,
                    .Ano = aval.NivelId,
                    .AnoLectivo = aval.AnoLetivo,
                    .Disciplina = disciplina.DisciplinaId,
                    .Turma = aval.TurmaId,
                    .Professor = aval.ProfessorId,
                    .AplicacaoOrigem = AppItem.Alunos,
                    .Matricula = aval.MatriculaId.ToString
                }

                ' The moment 1 and 2 JSON carries only MAC, PT and the option group. GetAluno and
                ' GetAlunosDaTurma read MAC and PT back from it.
                avaliacao.Actividade = (New Avaliacao2025.ActividadeParaAvaliacao With {.MAC = disciplina.MAC1, .PT = disciplina.PT1, .GrupoOpcaoDisciplinarId = disciplina.GrupoId}).ToJson
                avaliacao.NotaValor = disciplina.MT1
                ' NotaDescricao receives the same value as NotaValor.
                avaliacao.NotaDescricao = disciplina.MT1
                avaliacao.Momento = "1"
                avaliacao.Id = disciplina.AvaliacaoId1
                ' The id sent comes from AvaliacaoId1, as filled by the loaders, and the value
                ' returned by GravarAvaliacao replaces it.
                disciplina.AvaliacaoId1 = dadosAvaliacao.GravarAvaliacao(avaliacao)

                avaliacao.Actividade = (New Avaliacao2025.ActividadeParaAvaliacao With {.MAC = disciplina.MAC2, .PT = disciplina.PT2, .GrupoOpcaoDisciplinarId = disciplina.GrupoId}).ToJson
                avaliacao.NotaValor = disciplina.MT2
                avaliacao.NotaDescricao = disciplina.MT2
                avaliacao.Momento = "2"
                avaliacao.Id = disciplina.AvaliacaoId2
                disciplina.AvaliacaoId2 = dadosAvaliacao.GravarAvaliacao(avaliacao)

                ' Only moment 3 serializes MFD, EXA, EXAR and MF. MFD is saved exactly as given,
                ' and the two-decimal rounding is applied only when it is read back.
                avaliacao.Actividade = (New Avaliacao2025.ActividadeParaAvaliacao With {.MAC = disciplina.MAC3, .PT = disciplina.PT3, .MFD = disciplina.MFD, .EXA = disciplina.EXA, .EXAR = disciplina.EXAR, .MF = disciplina.MF, .GrupoOpcaoDisciplinarId = disciplina.GrupoId}).ToJson
                avaliacao.NotaValor = disciplina.MT3
                avaliacao.NotaDescricao = disciplina.MT3
                avaliacao.Momento = "3"
                avaliacao.Id = disciplina.AvaliacaoId3
                ' The moment 3 id is written back last. A failing GravarAvaliacao call would leave
                ' the ids of earlier moments and disciplines already updated.
                disciplina.AvaliacaoId3 = dadosAvaliacao.GravarAvaliacao(avaliacao)
            Next
        End Sub
    End Class
End Namespace
