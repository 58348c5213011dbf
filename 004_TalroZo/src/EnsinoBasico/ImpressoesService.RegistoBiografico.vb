' Fills a print table with one student's biographical record: one row per discipline, and along
' each row a fixed-width block of columns for each of the student's enrolments in the requested
' school years. The method, part of the partial ImpressoesService class, first reads the
' disciplines and enrolments from the basic-education database. It packs each enrolment into a
' '#'-joined string, then walks disciplines against enrolments, calling the enrolment, grade, exam
' and situation services for each cell. The caller passes a table whose columns are already
' defined, and non-numeric grades come back as entries in the legenda list.
Imports TalroZo.GLOBAL_
Imports InovarDal.SubSonicHelper.ConnString
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports SubSonic

Namespace EnsinoBasico
    Partial Public Class ImpressoesService

#Region "Registo biográfico 5ºano"


        ''' <summary>
        ''' Returns the same dt it receives, with rows added. Values reach dt.Rows.Add by position,
        ''' so dt's columns must be the discipline name followed by blocks of 14 values: year, year
        ''' label, class, number, three period grades, exam, dRecuperacao, total absences,
        ''' unjustified absences, observations, enrolment key and Fk_Ano. lAnos limits the classes'
        ''' year ids, and anoLectivo with periodo decides when observations for the current year
        ''' appear.
        ''' </summary>
        Public Function PreencheTabelasImpressaoRegistoBiografico_EB015(dt As DataTable, pkAluno As Integer, lAnos As List(Of Integer), ByRef legenda As List(Of String), acores As Boolean, anoLectivo As Integer, periodo As Integer, incluiLinhasSemNotas As Boolean, MostrarApenasDisciplinasDoAluno As Boolean, preencheFaltasDisciplina As Boolean) As DataTable
            Dim mService = New MatriculasNovoLayoutService
            Dim dmService = New MatriculaService
            Dim util = New UtilService()
            Dim tService As New TurmaServiceNovoLayout
            Dim dictInfoAluno As New Dictionary(Of Integer, String)

            Dim sqlDisciplinas = ""

            ' With the flag set, the query starts from the student's enrolment lines, so only
            ' disciplines those lines cover come back. Otherwise it starts from every discipline
            ' offered to the class and reaches the student only through the class's enrolments.
            If MostrarApenasDisciplinasDoAluno Then
                sqlDisciplinas = CType(DB.Select(
                    "DISTINCT " & Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                    Disciplina.Columns.NomeExtenso & " NomeExtenso",
                    OfertaCurricular.Columns.Pk_OfertaCurricular,
                    Matricula.Columns.Pk_Matricula,
                    MatrizCurricular.Columns.Ordem,
                    Turma.Columns.Fk_Ano & " Fk_Ano",
                    Matricula.Columns.Fk_Aluno,
                    LinhaMatricula.Columns.Fk_Matricula,
                    LinhaMatricula.Columns.Pk_LinhaMatricula
                    ), SqlQuery).From(Matricula.Schema) _
                        .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                        .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                        .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).BuildSqlStatement()
            Else
                sqlDisciplinas = CType(DB.Select(
                            "DISTINCT " & Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                            Disciplina.Columns.NomeExtenso & " NomeExtenso",
                            OfertaCurricular.Columns.Pk_OfertaCurricular,
                            Matricula.Columns.Pk_Matricula,
                          MatrizCurricular.Columns.Ordem,
                          Turma.Columns.Fk_Ano & " Fk_Ano",
                            Matricula.Columns.Fk_Aluno,
                            LinhaMatricula.Columns.Fk_Matricula,
                            LinhaMatricula.Columns.Pk_LinhaMatricula
                        ), SqlQuery).From(Disciplina.Schema) _
                            .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                            .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                            .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).BuildSqlStatement()
            End If


            ' The filter is appended as text after the built statement and serves both query
            ' shapes. The student is bound as @pkAluno, the year ids are inlined by BuildIN, lines
            ' in situation 5 are dropped, and rows follow the curriculum order.
            sqlDisciplinas &= " WHERE " & Matricula.Columns.Fk_Aluno & " = @pkAluno " &
                              " AND " & Turma.Columns.Fk_Ano & " IN " & UtilService.BuildIN(lAnos, "") &
                              " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5" &
                              " ORDER BY " & MatrizCurricular.Columns.Ordem

            Dim dtDisciplinas = SQL.Q(SubsonicProviderHelpers.Basico,
                                       sqlDisciplinas, SQL.Parameter("pkAluno", pkAluno))
            ' Disciplines added to the student's curriculum outside the class offer are appended
            ' here. A discipline returned by both queries appears twice but collapses into one
            ' dictionary entry below.
            dtDisciplinas.Merge(SQL.Q(SubsonicProviderHelpers.Basico,
                                       CType(DB.Select(
                                             Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                                             Disciplina.Columns.NomeExtenso & " NomeExtenso"
                                         ), SqlQuery).From(Disciplina.Schema) _
                            .InnerJoin(AdicaoCurriculoAluno.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                            .InnerJoin(Matricula.Pk_MatriculaColumn, AdicaoCurriculoAluno.Fk_MatriculaColumn) _
                            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).BuildSqlStatement() &
                             " WHERE " & Turma.Columns.Fk_Ano & " IN " & UtilService.BuildIN(lAnos, "") &
                                    " AND " & Matricula.Fk_AlunoColumn.QualifiedName & " = @pkAluno", SQL.Parameter("pkAluno", pkAluno)))

            Dim turmas_pkturma As New List(Of Integer)


            Dim dictOrdemSituacoes As Dictionary(Of Integer, SituacaoMatricula)
            Dim sj As Dictionary(Of Integer, List(Of Integer))

            Dim turmas_pkmatricula As List(Of Integer)
            Dim totalLinhasAgrupadas As Integer
            Dim levelData As Dictionary(Of Integer, NomeAnoEscolar)


            ' Gives one row per enrolment of the student in a class of the listed years, oldest
            ' school year and enrolment date first. The inner join with LinhaMatricula drops
            ' enrolments that have no lines.
            Using dtMatriculas = CType(DB.Select(SubsonicExtensions.Group(Turma.Pk_TurmaColumn, "Pk_Turma"),
                                           SubsonicExtensions.Group(Turma.AnoLectivoColumn, "AnoLectivo"),
                                           SubsonicExtensions.Group(Turma.DesignacaoColumn, "Designacao"),
                                           SubsonicExtensions.Group(Matricula.Pk_MatriculaColumn, "Pk_Matricula"),
                                           SubsonicExtensions.Group(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdemTurma"),
                                           SubsonicExtensions.Group(Matricula.Fk_SituacaoDaMatriculaColumn, "Fk_SituacaoDaMatricula"),
                                           SubsonicExtensions.Group(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacaoDaMatricula"),
                                           SubsonicExtensions.Group(Matricula.Fk_NivelColumn, "Fk_Ano"),
                                           SubsonicExtensions.Group(Matricula.NaoSujeitoAvaliacaoColumn, "NaoSujeitoAvaliacao"),
                                           SubsonicExtensions.Group(Matricula.Fk_TipoEnsinoColumn, "Fk_TipoEnsino"),
                                           SubsonicExtensions.Group(Matricula.Fk_AnoRegularColumn, "Fk_AnoRegular"),
                                           SubsonicExtensions.Group(LinhaMatricula.Fk_MatriculaColumn, ""),
                                           SubsonicExtensions.Group(Matricula.DataMatriculaColumn, "")), SqlQuery).From(Turma.Schema) _
                                               .InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                                               .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                               .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                                               .And(Turma.Columns.Fk_Ano).In(lAnos) _
                                               .OrderAsc(Turma.Columns.AnoLectivo) _
                                               .OrderAsc(Matricula.Columns.DataMatricula).
                                               ExecuteDataSet().Tables(0)

                turmas_pkmatricula = New List(Of Integer)
                ' Only the last eight rows are kept. With 10 rows this starts at 2, so the two
                ' oldest rows are skipped and the other eight enter dictInfoAluno; with eight or
                ' fewer rows nothing is skipped.
                totalLinhasAgrupadas = dtMatriculas.Rows.Count - 8
                ' The level and regular-year ids of every row, zeros removed, are resolved in one
                ' call so the per-row lookup needs no further queries. An id missing from the
                ' result falls back to an empty NomeAnoEscolar.
                levelData = util.DaListaNomeAnoEscolar(dtMatriculas.Rows.Cast(Of DataRow)() _
                        .SelectMany(Function(x) New Integer() {x.Try("Fk_Ano", 0), x.Try("Fk_AnoRegular", 0)}) _
                        .Where(Function(x) x > 0).Distinct().ToList())

                ' Taken from all rows, including the skipped ones, so the CEF check below also
                ' sees classes that get no column.
                turmas_pkturma = dtMatriculas.Distinct("Pk_Turma")
                For Each dr As DataRow In dtMatriculas.Rows
                    ' For example, AnoLectivo 2019 gives "2019/2020"; later code recovers 2019 by
                    ' splitting on "/".
                    Dim anoLectivo_AnoLectivo = dr.Try("AnoLectivo") & "/" & (dr.Try("AnoLectivo", 0) + 1)
                    Dim turma_designacao = dr.Try("Designacao").Trim()
                    Dim turma_idANoEscolaridade = CursoArtisticoHelper.DaIdAnoEscolaridadeMatricula(dr.Try("Fk_Ano", 0), dr.Try("Fk_TipoEnsino", 0), dr.Try("Fk_AnoRegular", 0), dr.Try("Pk_Turma", 0))
                    Dim levelDataInfo = levelData.Try(turma_idANoEscolaridade, New NomeAnoEscolar())
                    Dim turma_idAnoEscolaridade_Sigla = levelDataInfo.NomeAbreviadoParaTurma
                    ' When Fk_NivelEnsino is 2, the label is built from the designation instead; a
                    ' designation of "5" would give "5º Ano".
                    If (levelDataInfo.Fk_NivelEnsino = 2) Then
                        turma_idAnoEscolaridade_Sigla = "{0}º Ano".FormatWith(levelDataInfo.Designacao)
                    End If
                    Dim matricula_Pk_Matricula = dr.Try("Pk_Matricula", 0)
                    Dim aluno_NumeroOrdem = util.TryGetValue(Of String)(dr.Item("NumeroOrdemTurma"), "0")

                    ' Later code reads these fields back by position: 0 year label, 4 enrolment
                    ' key, 5 not-evaluated flag, 6 Fk_Ano, 7 situation (default 1), 8 situation
                    ' date, 9 class key. Their order must not change.
                    Dim lInfoAluno As New List(Of String)

                    lInfoAluno.Add(anoLectivo_AnoLectivo)
                    lInfoAluno.Add(turma_idAnoEscolaridade_Sigla)
                    lInfoAluno.Add(turma_designacao)
                    lInfoAluno.Add(aluno_NumeroOrdem)
                    lInfoAluno.Add(matricula_Pk_Matricula)
                    lInfoAluno.Add(dr.Try(Of Boolean)("NaoSujeitoAvaliacao", False))
                    lInfoAluno.Add(dr.Try("Fk_Ano"))
                    lInfoAluno.Add(dr.Try("Fk_SituacaoDaMatricula", 1))
                    lInfoAluno.Add(dr.Try(Of Date)("DataSituacaoDaMatricula", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded())
                    lInfoAluno.Add(dr.Try("Pk_Turma", 0))
                    If (totalLinhasAgrupadas > 0) Then
                        totalLinhasAgrupadas = (totalLinhasAgrupadas - 1)
                    Else
                        ' Keyed by enrolment, so a later row for the same enrolment replaces an
                        ' earlier one.
                        dictInfoAluno(matricula_Pk_Matricula) = String.Join("#", lInfoAluno)
                    End If
                Next

            End Using
            ' Later rows overwrite earlier names, which also merges duplicates from the two
            ' discipline queries.
            Dim dictDisciplinas As New Dictionary(Of Integer, String)
            For Each dr As DataRow In dtDisciplinas.Rows
                Dim nomeCurto As String = dr.Try("NomeExtenso")
                Dim pkDisciplina As Integer = dr.Try("Pk_Disciplina", 0)
                dictDisciplinas(pkDisciplina) = nomeCurto
            Next
            ' Discipline 379 takes its label from GetNomePLNMComNivel, given the discipline rows
            ' and a map from enrolment key to start year; "2019/2020" maps to 2019.
            If dictDisciplinas.ContainsKey(379) Then
                Dim dictAnoLectivoMatricula = dictInfoAluno.ToDictionary(Function(x) x.Key, Function(x) CInt(Split(x.Value, "#")(0).Split("/"c)(0)))
                dictDisciplinas(379) = GetNomePLNMComNivel(dtDisciplinas, dictAnoLectivoMatricula)
            End If
            ' Two extra rows with keys -1 and -2 are added when VerificaAnoTurmaPelasTurmas
            ' reports a true NivelEnsino.CEF entry for any class. This check runs only when at
            ' least one real discipline was found.
            If dictDisciplinas.Count > 0 Then

                Dim dictAno = tService.VerificaAnoTurmaPelasTurmas(turmas_pkturma)
                Dim nivelEnsinoIn = dictAno.SelectMany(Function(x) x.Value).Where(Function(x) x.Value AndAlso x.Key.IsIn({NivelEnsino.CEF})).Count()
                If nivelEnsinoIn > 0 Then
                    dictDisciplinas(-1) = "Estágio em Contexto de Trabalho"
                    dictDisciplinas(-2) = "Prova de Avaliação Final"
                End If
            End If

            dictOrdemSituacoes = UtilService.HashSituacao((From x In dictInfoAluno.Values Select CInt(Split(x, "#")(7))).ToList())
            turmas_pkmatricula = (From x In dictInfoAluno.Values Select CInt(Split(x, "#")(4))).ToList()

            ' sj caches, per enrolment, the periods its enrolment date covers.
            ' Get_PeriodosQueDataMatriculaAbrange therefore runs once per enrolment instead of
            ' once per discipline.
            sj = New Dictionary(Of Integer, List(Of Integer))
            For Each dr1 In dictDisciplinas.Keys
                Dim aValues = New List(Of String)
                aValues.Add(dictDisciplinas(dr1))
                Dim pkLinha = 0
                For Each acci_ In dictInfoAluno
                    Dim infoAluno = Split(acci_.Value, "#")
                    Dim linhaMatricula_Pk_Matricula As Integer = infoAluno(4)
                    Dim nNaoSujeitoAvaliacao As Boolean = infoAluno(5)
                    ' anoAluno holds position 9, the class key, which is later compared with the
                    ' last class id attended in that year.
                    Dim anoAluno As Integer = infoAluno(9)
                    Dim anoEscolaridadeAtual As Integer = infoAluno(6)

                    ' pkLinha counts the blocks written so the padding loop knows how many remain.
                    pkLinha += 1
                    aValues.Add(infoAluno(0))
                    aValues.Add(infoAluno(1))
                    aValues.Add(infoAluno(2))
                    aValues.Add(infoAluno(3))
                    Dim resultExame As String = "--"
                    Dim dRecuperacao = "--"
                    Dim mFaltasTotais As Integer = 0
                    Dim mFaltasInjustificadas As Integer = 0
                    Dim turma_ano = CInt(infoAluno(0).Split("/"c)(0))
                    ' The negative-key rows carry no period grades. For Fk_Ano 19, 20, 22 or 23,
                    ' the dRecuperacao column shows the habilitation's Ect (key -1) or Paf (key
                    ' -2); otherwise it stays "--".
                    If (dr1 < 0) Then
                        If (anoEscolaridadeAtual.IsIn({19, 20, 22, 23})) Then
                            Dim habilitacao = ECTService.GetHabilitacao(linhaMatricula_Pk_Matricula)

                            If dr1 = -1 Then
                                dRecuperacao = CStr(habilitacao.Ect)
                            ElseIf dr1 = -2 Then
                                dRecuperacao = CStr(habilitacao.Paf)
                            End If

                        End If
                        aValues.Add("--")
                        aValues.Add("--")
                        aValues.Add("--")
                    Else
                        ' Three grade cells are written for each returned row, and the absence
                        ' counters keep the values of the last row.
                        For Each dr2x As DataRow In mService.DaFaltasENotasAlunoEB015eEB012(linhaMatricula_Pk_Matricula, anoAluno, dr1, turma_ano).Rows
                            mFaltasInjustificadas = dr2x("FI")
                            mFaltasTotais = dr2x("FT")


                            ' Enrolments marked not subject to evaluation show "--" in all three
                            ' periods and skip the exam lookup.
                            If (nNaoSujeitoAvaliacao) Then
                                aValues.Add("--")
                                aValues.Add("--")
                                aValues.Add("--")
                            Else
                                Dim nota1P = "--"
                                Dim nota2P = "--"
                                Dim nota3P = "--"

                                Dim periodos As New List(Of Integer)
                                If sj.ContainsKey(linhaMatricula_Pk_Matricula) Then
                                    periodos = sj(linhaMatricula_Pk_Matricula)
                                Else
                                    periodos = dmService.Get_PeriodosQueDataMatriculaAbrange(linhaMatricula_Pk_Matricula)
                                    sj(linhaMatricula_Pk_Matricula) = periodos
                                End If

                                ' A period grade is shown only if the enrolment date covers that
                                ' period. A non-numeric grade other than "" or "--" also appends
                                ' "grade » description" to legenda each time it occurs, so repeats
                                ' reach the caller.
                                If (periodos.Contains(1)) Then
                                    nota1P = dr2x.Try("Notas1P")
                                    If Not IsNumeric(nota1P) AndAlso Not Trim(nota1P).IsIn({"", "--"}) Then
                                        legenda.Add(nota1P & " » " & dr2x.Try("Descricao1P"))
                                    End If
                                End If

                                If (periodos.Contains(2)) Then
                                    nota2P = dr2x.Try("Notas2P")
                                    If Not IsNumeric(nota2P) AndAlso Not Trim(nota2P).IsIn({"", "--"}) Then
                                        legenda.Add(nota2P & " » " & dr2x.Try("Descricao2P"))
                                    End If
                                End If

                                If (periodos.Contains(3)) Then
                                    nota3P = dr2x.Try("Notas3P")
                                    If Not IsNumeric(nota3P) AndAlso Not Trim(nota3P).IsIn({"", "--"}) Then
                                        legenda.Add(nota3P & " » " & dr2x.Try("Descricao3P"))
                                    End If
                                End If

                                aValues.Add(nota1P)
                                aValues.Add(nota2P)
                                aValues.Add(nota3P)

                                ' For Fk_Ano 8, 10 or 13, the exam result and a final value come
                                ' from the raw third-period grade and the acores flag. The first
                                ' fills the exam column and the second fills dRecuperacao.
                                If ({8, 10, 13}.Contains(CInt(infoAluno(6)))) Then
                                    Dim x As List(Of String) = mService.DaNotaExameEClassificacaoFinalParaImpressoes(dr1, linhaMatricula_Pk_Matricula, dr2x.Try("Notas3P"), acores)
                                    resultExame = x(0)
                                    dRecuperacao = x(1)
                                End If
                            End If
                        Next


                    End If


                    aValues.Add(resultExame)
                    aValues.Add(dRecuperacao)

                    ' Absences appear only when requested and above zero; the negative-key rows
                    ' always show "--" because their counters stay 0.
                    aValues.Add(If(preencheFaltasDisciplina AndAlso mFaltasTotais > 0, CStr(mFaltasTotais), "--"))
                    aValues.Add(If(preencheFaltasDisciplina AndAlso mFaltasInjustificadas > 0, CStr(mFaltasInjustificadas), "--"))

                    Dim situacaoMatr As Integer = infoAluno(7)

                    Dim suObservacao As New List(Of String)
                    Dim ultimoAno = dmService.ListarUltimoIDTurmaQueOAlunoFrequentouNoAnoLectivo(pkAluno, turma_ano)

                    Dim hh = mService.CheckAlunoPIEF(linhaMatricula_Pk_Matricula)
                    ' A mention is added for a matriculated enrolment whose year is before
                    ' anoLectivo, or equals it with periodo 3 or CheckAlunoPIEF true, and only if
                    ' its class is the last one attended that year. For example, with anoLectivo
                    ' 2020 and periodo 2, a 2019 enrolment qualifies, while a 2020 one needs
                    ' CheckAlunoPIEF.
                    If (turma_ano < anoLectivo OrElse (turma_ano = anoLectivo AndAlso (periodo = 3 OrElse hh))) AndAlso util.GetSituacoesMatriculado().Contains(situacaoMatr) Then
                        If ultimoAno = anoAluno Then
                            suObservacao.Add(mService.ListarMencaoByIdMatricula(linhaMatricula_Pk_Matricula, anoAluno))
                        End If


                    End If
                    ' Exclusive with the branch above: other situations show their abbreviation
                    ' and date instead, such as "X (15/03/2020)". An empty result becomes "--".
                    If Not util.GetSituacoesMatriculado().Contains(situacaoMatr) Then
                        suObservacao.Add(dictOrdemSituacoes.Try(situacaoMatr, (New SituacaoMatricula())).Abreviatura & " (" & infoAluno(8) & ")")
                    End If

                    Dim observacoesString = String.Join(" - ", suObservacao)
                    If observacoesString = "" Then observacoesString = "--"

                    aValues.Add(observacoesString)
                    ' The last two cells of each block hold the enrolment key and Fk_Ano; padding
                    ' blocks put "0" there.
                    aValues.Add(CStr(linhaMatricula_Pk_Matricula))
                    aValues.Add(infoAluno(6))

                Next

                ' Pads to seven blocks so rows share a width. Each padding block has nine "--" for
                ' the info, grades, exam and dRecuperacao, three "--" for absences and
                ' observations, and two "0". With three enrolments, blocks 4 to 7 add 56 values;
                ' with eight kept enrolments nothing is added.
                For k = pkLinha + 1 To 7
                    For m = 1 To 9
                        aValues.Add("--")
                    Next
                    aValues.Add("--")
                    aValues.Add("--")
                    aValues.Add("--")
                    aValues.Add("0")
                    aValues.Add("0")
                Next
                dt.Rows.Add(aValues.ToArray())
                dt.AcceptChanges()
                ' Without incluiLinhasSemNotas, the new row is removed when all 21 period cells of
                ' blocks 1 to 7 are "--" or empty. Exam, absence and observation cells are not
                ' checked.
                If Not incluiLinhasSemNotas Then
                    Dim linha = dt.Rows(dt.Rows.Count - 1)
                    Dim ultimasNotas As New List(Of String)
                    For k = 1 To 7
                        ultimasNotas.Add(linha.Try("PrimeiroPeriodo" & k))
                        ultimasNotas.Add(linha.Try("SegundoPeriodo" & k))
                        ultimasNotas.Add(linha.Try("TerceiroPeriodo" & k))
                    Next
                    If ultimasNotas.Where(Function(x) x.IsIn({"--", ""})).Count() = ultimasNotas.Count Then
                        dt.Rows.Remove(linha)
                    End If
                End If
            Next
            dt.AcceptChanges()
            Return dt
        End Function


#End Region

    End Class
End Namespace
