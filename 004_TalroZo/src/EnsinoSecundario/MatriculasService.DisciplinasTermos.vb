' Builds the discipline lines that a secondary-school enrolment shows on its term documents,
' combining the enrolment's curricular disciplines and internal grades with the student's exam
' results. One query returns every discipline of the enrolment with its grade columns in
' curriculum order. The student's active qualification record and its per-discipline notes,
' together with the school year, then decide for each discipline whether its exam counts. The
' caller's list of codes picks which kinds of line are produced: subject lines, final-grade lines,
' and per-phase exam or reappraisal lines whose grade blends the internal grade with the exam.
' Optional passes then append the student's external exams for the year, first those without the
' ingresso flag and then those with it.
Imports ServiceStack
Imports MilaLia.Core.Extensions.Collections.Lists
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DAL.Enumerados
Imports MilaLia.Core.Enumerados
Imports Telerik.Reporting.Expressions
Imports Telerik.Reporting
Imports RestSharp
Imports System.Security.Cryptography
Imports TalroZo.DALDTOs
Imports SubSonic
Imports MilaLia.AvaliacoesDsl
Imports System.Net.Sockets
Imports ServiceStack.Text
Imports TalroZo.BO
Imports TalroZo.DALDTOs.AgrupamentoExportacao
Imports TalroZo.DALDTOs.BuscarDadosM40K
Imports TalroZo.GLOBAL_
Imports galnevex.ExcelManager
Imports MilaLia.Core.Extensions.Text
Imports MilaLia.Utilizadores
Imports System.Web
Imports MilaLia.E360WsProxy.AddUtilizadorToGroupResponse
Imports ServiceStack.Logging
Imports TalroZo.DALDTOs.Auxilio
Imports EstruturaTabelas = InovarDal.DALENSINOBASICO
Imports DALIDENT = InovarDal.DALIDENT
Imports Amazon.Runtime
Imports System.Web.Hosting


Namespace EnsinoSecundario
    Partial Public Class MatriculasService

#Region "Disciplinas esquema sem recurso ao SubSonic"


        ''' <summary>
        ''' Returns one DTODisciplinaImpressaoS6 per printed line, not one per discipline: a
        ''' discipline can yield a subject line, a final line and several exam lines, or none at
        ''' all. The codes in tipo are matched as whole list elements, so "F" and "1F" are
        ''' independent and a caller wanting both must pass both. anoLectivo drives the exam rules
        ''' and the external queries; externos and comIngresso switch on the two external passes;
        ''' semNotas keeps disciplines whose evaluation type is outside 3, 4 and 5;
        ''' removerCIFNegativa changes the last flag on plain final lines.
        ''' </summary>
        Public Function DaListaDisciplinasAlunoTermos(idMatricula As Integer, tipo As List(Of String), anoLectivo As Integer, externos As Boolean, semNotas As Boolean, comIngresso As Boolean, removerCIFNegativa As Boolean) As List(Of TalroZo.DALDTOs.DTODisciplinaImpressaoS6)
            ' Used by every branch below to turn grade strings into Double values and to blank out
            ' zero results.
            Dim _UtilService As New UtilService()

            ' The inner joins drop any discipline that lacks a turn offer, curricular offer,
            ' matrix line or type correspondence, while the two left joins keep disciplines that
            ' have no grade record yet. Ordering by the matrix Ordem column matters beyond
            ' presentation: examePassadoFlag, once set on one row, changes the exam rule only for
            ' rows that come after it.
            Dim dtDisciplinas As DataTable = EstruturaTabelas.DB.Select(EstruturaTabelas.Matricula.Columns.Fk_Aluno, EstruturaTabelas.Disciplina.Columns.Pk_Disciplina,
                                                        EstruturaTabelas.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, EstruturaTabelas.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, EstruturaTabelas.MatrizCurricular.Columns.Fk_Curso,
                                                        EstruturaTabelas.OfertaCurricular.Fk_TurmaColumn.QualifiedName,
                                                        EstruturaTabelas.Disciplina.Columns.NomeExtenso, EstruturaTabelas.MatrizCurricular.Columns.Categoria,
                                                        EstruturaTabelas.LinhaMatriculaNotasSecundario.Columns.Nota_Cif, EstruturaTabelas.LinhaMatriculaNotasSecundario.Columns.Nota_Cfd,
                                                        EstruturaTabelas.LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1, EstruturaTabelas.LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2,
                                                        EstruturaTabelas.LinhaMatriculaNotasSecundario.Columns.Fk_Avaliacao,
                                                        EstruturaTabelas.LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Pontos, EstruturaTabelas.LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Pontos
                                                        ).From(EstruturaTabelas.Matricula.Schema).
                InnerJoin(EstruturaTabelas.LinhaMatricula.Fk_MatriculaColumn, EstruturaTabelas.Matricula.Pk_MatriculaColumn).
                LeftOuterJoin(EstruturaTabelas.LinhaMatriculaNota.Fk_LinhaMatriculaColumn, EstruturaTabelas.LinhaMatricula.Pk_LinhaMatriculaColumn).
                LeftOuterJoin(EstruturaTabelas.LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn, EstruturaTabelas.LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn).
                InnerJoin(EstruturaTabelas.OfertaTurno.Pk_OfertaTurnoColumn, EstruturaTabelas.LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(EstruturaTabelas.OfertaCurricular.Pk_OfertaCurricularColumn, EstruturaTabelas.OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(EstruturaTabelas.MatrizCurricular.Pk_MatrizCurricularColumn, EstruturaTabelas.OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(EstruturaTabelas.Disciplina.Pk_DisciplinaColumn, EstruturaTabelas.MatrizCurricular.Fk_DisciplinaColumn).
                InnerJoin(EstruturaTabelas.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, EstruturaTabelas.MatrizCurricular.Pk_MatrizCurricularColumn).
                Where(EstruturaTabelas.Matricula.Columns.Pk_Matricula).IsEqualTo(idMatricula).
                OrderAsc(EstruturaTabelas.MatrizCurricular.Columns.Ordem).ExecuteDataSet().Tables(0)
            ' The loop below converts several of these columns with direct Integer casts, which
            ' would throw on DBNull, so the table is passed through UnNullify before any row is
            ' read.
            dtDisciplinas.UnNullify()

            ' Filled in a fixed order and returned unsorted, so the order of the appends below is
            ' the printed order.
            Dim listaDisciplinas As New List(Of TalroZo.DALDTOs.DTODisciplinaImpressaoS6)
            ' Loaded by primary key; its Fk_Aluno, Fk_Turma and Fk_Nivel feed the queries and year
            ' rules below.
            Dim matricula As New EstruturaTabelas.Matricula(idMatricula)
            ' Only its Fk_Ano is used, to decide which disciplines the "S" lines include.
            Dim TurmaMatricula As New EstruturaTabelas.Turma(matricula.Fk_Turma)

            ' True selects the 75/25 blend of internal grade and exam in every phase block; any
            ' other returned value gives 70/30.
            Dim ponderacaoExame As Boolean = SecundarioService.GetPonderacaoExame(matricula.Fk_Aluno) = 25

            ' ExecuteSingle yields one active qualification record of the student; its
            ' Fk_Curriculo is needed by both SecundarioService lookups inside the loop.
            Dim habilitacoes = DALIDENT.DB.Select.From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(matricula.Fk_Aluno).And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()

            ' Without an active qualification nothing is returned at all, not even external exams,
            ' because this return comes before the externos and comIngresso passes.
            If habilitacoes Is Nothing Then
                Return listaDisciplinas
            End If

            ' Notes of the student's active qualification records, searched per discipline inside
            ' the loop; their Exame11Ano and Exame12Ano flags can override whether a discipline's
            ' exam is shown.
            Dim notas = DALIDENT.DB.Select(DALIDENT.Tables.HabilitacoesSecundarioNota & ".*").
            From(DALIDENT.HabilitacoesSecundarioNota.Schema).
            InnerJoin(DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn).
            Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(matricula.Fk_Aluno).
            And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).
            ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioNotaCollection)().GetList()

            ' Carried across rows, not reset per discipline: once discipline 185 has Exame11Ano
            ' set, every later row of type 4 with a note takes that note's Exame11Ano as the exam
            ' decision.
            Dim examePassadoFlag As Boolean = False

            ' Each iteration can append up to eight lines: one subject line, one final line and
            ' one for each of the six phase blocks.
            For Each row As DataRow In dtDisciplinas.Rows

                ' Direct conversions; all of these columns come from inner-joined tables except
                ' Fk_Avaliacao, which comes through a left join.
                Dim idAluno As Integer = row(EstruturaTabelas.Matricula.Columns.Fk_Aluno)
                Dim idDisciplina As Integer = row(EstruturaTabelas.Disciplina.Columns.Pk_Disciplina)
                Dim fkTipoDisciplina As Integer = row(EstruturaTabelas.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina)
                Dim idCurso As Integer = row(EstruturaTabelas.MatrizCurricular.Columns.Fk_Curso)
                Dim idTurma As Integer = row(EstruturaTabelas.OfertaCurricular.Columns.Fk_Turma)
                Dim fkAvaliacao As Integer = row(EstruturaTabelas.LinhaMatriculaNotasSecundario.Columns.Fk_Avaliacao)
                Dim idGrupoOpcao As Integer = row(EstruturaTabelas.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar)

                Dim var As String = ""

                ' When Nota_Cif reads as the string "0" the Cfd column is used instead, so Cif "0"
                ' with Cfd "13" gives cifValue 13. This value gates the final line, which needs it
                ' non-zero, and every phase block, which needs it at least 10.
                Dim cifValue As Double = _UtilService.CDouble(If(row.Try(EstruturaTabelas.LinhaMatriculaNotasSecundario.Columns.Nota_Cif) = "0", row.Try(EstruturaTabelas.LinhaMatriculaNotasSecundario.Columns.Nota_Cfd), row.Try(EstruturaTabelas.LinhaMatriculaNotasSecundario.Columns.Nota_Cif)))

                'disciplinas com regra de exmae a 12º
                Dim notaExame As Boolean = (New SecundarioService()).VerificaDisciplinaComExame(idDisciplina, idGrupoOpcao, idCurso, fkTipoDisciplina, habilitacoes.Fk_Curriculo)

                ' Find returns the first note for this discipline; with no note the decision from
                ' VerificaDisciplinaComExame stands, apart from the year reset further down.
                Dim itenNota = notas.Find(Function(x) x.Fk_Disciplina = idDisciplina)
                If itenNota IsNot Nothing Then
                    ' Only takes effect after discipline 185 was met earlier in curriculum order
                    ' with Exame11Ano set.
                    If fkTipoDisciplina = 4 And examePassadoFlag = True Then
                        notaExame = itenNota.Exame11Ano
                    End If

                    '20220919 - trazer sempre o exame de port quando debemrem o exame
                    If idDisciplina = 185 And itenNota.Exame11Ano Then
                        ' Sets the flag read by type-4 rows later in the loop and forces this
                        ' discipline's own exam on.
                        examePassadoFlag = True
                        notaExame = True
                    End If
                End If

                ' From 2023 onwards the notes decide outright and replace the earlier result:
                ' discipline 185 follows Exame11Ano, types 1 and 3 follow Exame12Ano, type 4
                ' follows Exame11Ano, and other types keep the previous value. With no note for
                ' the discipline nothing changes here.
                If anoLectivo >= 2023 AndAlso itenNota IsNot Nothing Then
                    If idDisciplina = 185 Then
                        notaExame = itenNota.Exame11Ano
                    ElseIf fkTipoDisciplina.IsIn(1, 3, 4) Then
                        notaExame = If(fkTipoDisciplina.IsIn(1, 3), itenNota.Exame12Ano, itenNota.Exame11Ano)
                    End If
                End If

                ' Runs last, so it wins over both rules above: for 2019 to 2022, and for 2023 when
                ' the enrolment's Fk_Nivel is 16, no discipline shows an exam line and the type-4
                ' carry-over is cleared.
                If anoLectivo.IsIn(2019, 2020, 2021, 2022) OrElse (anoLectivo = 2023 AndAlso matricula.Fk_Nivel = 16) Then
                    examePassadoFlag = False
                    notaExame = False
                End If

                ' Appended to the discipline name in every internal line this row produces; only
                ' option groups 25, 26 and 43 get a suffix.
                Dim sufixoLingua As String = ""

                Select Case idGrupoOpcao
                    Case 25
                        sufixoLingua = " (LEI)"
                    Case 26
                        sufixoLingua = " (LEII)"
                    Case 43
                        sufixoLingua = " (LEIII)"
                End Select

                'Se não forem disciplinas somatório(3,4,5) e se também n for selecionado o parametro sem notas o aluno n aparece neste tipo de disciplina
                If Not {3, 4, 5}.Contains(fkAvaliacao) And semNotas = False Then
                    ' The exam-flag work above has already run for a skipped row, so a skipped
                    ' discipline 185 can still set examePassadoFlag for later rows.
                    Continue For
                End If

                ' Cfd starts as the stored final grade and is later replaced by the blended value
                ' in each phase block that finds an exam.
                Dim Cfd = _UtilService.IfZeroReturnEmptyValue(row.Try(EstruturaTabelas.LinhaMatriculaNotasSecundario.Columns.Nota_Cfd))
                ' Evaluation type 4 prints the text "Não Aprovado" in place of any numeric final
                ' grade.
                If fkAvaliacao = 4 Then
                    Cfd = "Não Aprovado"
                End If

                ' Fetched once per discipline and shared by all six phase blocks, each of which
                ' takes the first entry matching its phase.
                Dim listExames = GetExamesParaTermos(idAluno, idDisciplina, fkTipoDisciplina, idGrupoOpcao, anoLectivo)

                ' Subject lines carry no grades. The year filter inside also decides whether the
                ' rest of the row runs, since its Continue For skips the final and exam lines too.
                If tipo.Contains("S") Then

                    'validar aqui se o sexto ano conta
                    Dim listaDisciplinasNaoTem As List(Of Integer) = (New SecundarioService()).DaListaAnosQueDisciplinaNaoTem(habilitacoes.Fk_Curriculo, idDisciplina, fkTipoDisciplina)

                    ' For class year 15 the discipline is kept only when the count is exactly 1,
                    ' as VB reads Count = 1 = False as (Count = 1) = False. For year 16 it is kept
                    ' when the count is 0 or 2, and any other class year keeps every discipline.
                    If TurmaMatricula.Fk_Ano = 15 Then
                        If (listaDisciplinasNaoTem.Count = 1 = False) Then
                            Continue For
                        End If
                    ElseIf TurmaMatricula.Fk_Ano = 16 Then
                        If listaDisciplinasNaoTem.Count.IsIn(0, 2) = False Then
                            Continue For
                        End If
                    End If

                    ' The option group is read again with a default of 0; the four empty strings
                    ' leave the grade fields blank.
                    listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(idDisciplina, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                                                                                      fkTipoDisciplina, idCurso, idTurma,
                                                                                      row.Try(EstruturaTabelas.Disciplina.Columns.NomeExtenso) & sufixoLingua, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Categoria), "", "", "", "", True))
                End If

                ' Needs a non-zero internal grade. When the exam counts, the plain final line is
                ' left out if "1F" or "2F" was also requested, because those blocks print the
                ' blended line instead; a "3F" request alone does not suppress it.
                If tipo.Contains("F") And cifValue <> 0 Then
                    If notaExame Then
                        If Not (tipo.Contains("1F") Or tipo.Contains("2F")) Then
                            listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(idDisciplina, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                                                                                           fkTipoDisciplina, idCurso, idTurma, row.Try(EstruturaTabelas.Disciplina.Columns.NomeExtenso) & sufixoLingua, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Categoria), Cfd, "", cifValue, var, False))
                        End If
                    Else
                        ' With removerCIFNegativa the last flag follows cifValue >= 10, so 9 gives
                        ' False and 10 gives True; without it the flag is always True.
                        listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(idDisciplina, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                                                                                                   fkTipoDisciplina, idCurso, idTurma, row.Try(EstruturaTabelas.Disciplina.Columns.NomeExtenso) & sufixoLingua, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Categoria), Cfd, "", cifValue, var, If(removerCIFNegativa, cifValue >= 10, True)))
                    End If

                ElseIf idDisciplina = 11 And tipo.Contains("F") Then
                    listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(idDisciplina, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                              fkTipoDisciplina, idCurso, idTurma, row.Try(EstruturaTabelas.Disciplina.Columns.NomeExtenso) & sufixoLingua, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Categoria), Cfd, "", Cfd, var, True))
                End If

                ' Phase-1 block. It needs an internal grade of at least 10, so a discipline with
                ' cifValue 9 gets no exam line even when an exam is recorded.
                If (tipo.Contains("1F")) And cifValue >= 10 Then

                    ' First phase-1 exam for this discipline in the list fetched above.
                    Dim examesDiscAluno As EstruturaTabelas.ExameSecundario = listExames.Find(Function(x) x.Fase = 1)

                    Dim ExameValor As String = ""

                    If examesDiscAluno IsNot Nothing Then
                        ' Points are rounded, divided by 10 and rounded again away from zero, so
                        ' 145 points give 14.5 and then 15, and 144 give 14.4 and then 14. var
                        ' keeps the rounded points themselves, here 145.
                        ExameValor = _UtilService.IfZeroReturnEmptyValue(Math.Round(Math.Round(_UtilService.CDouble(examesDiscAluno.ExamePontos.ToString()), MidpointRounding.AwayFromZero) / 10, MidpointRounding.AwayFromZero))
                        var = _UtilService.IfZeroReturnEmptyValue(Math.Round(_UtilService.CDouble(examesDiscAluno.ExamePontos.ToString()), MidpointRounding.AwayFromZero))

                        ' With cifValue 14 and exam 15, 0.75×14 + 0.25×15 = 14.25, rounded to 14;
                        ' with 70/30, 9.8 + 4.5 = 14.3, also 14. Decimal arithmetic keeps .5
                        ' midpoints exact, so a blend of 14.5 rounds to 15.
                        If ponderacaoExame Then
                            Cfd = Math.Round(((CDec(cifValue) * 0.75D) + (CDec(_UtilService.CDouble(ExameValor)) * 0.25D)), MidpointRounding.AwayFromZero)
                        Else
                            Cfd = Math.Round(((CDec(cifValue) * 0.7D) + (CDec(_UtilService.CDouble(ExameValor)) * 0.3D)), MidpointRounding.AwayFromZero)
                        End If

                        ' For an exam not marked internal the exam grade replaces the blend and
                        ' cifValue becomes 0; since every later phase block requires cifValue >=
                        ' 10, none of them runs for this discipline afterwards.
                        If examesDiscAluno.Interno = False Then
                            Cfd = ExameValor
                            cifValue = 0
                        End If
                    End If

                    ' The changes to Cfd, var and cifValue made above persist into the later
                    ' blocks even when this line is not added.
                    If notaExame And ExameValor <> "" Then
                        listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(idDisciplina, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                             fkTipoDisciplina, idCurso, idTurma, row.Try(EstruturaTabelas.Disciplina.Columns.NomeExtenso) & sufixoLingua & " (Exame 1ª Fase)", row.Try(EstruturaTabelas.MatrizCurricular.Columns.Categoria), Cfd, ExameValor, cifValue, var, True))
                    End If
                End If

                If tipo.Contains("1R") And cifValue >= 10 Then
                    ' Reappraisal counterpart of phase 1: it looks for a phase-1 exam whose
                    ' Reapreciação text is non-empty and uses that text as the points.
                    Dim examesDiscAluno As EstruturaTabelas.ExameSecundario = listExames.Find(Function(x) x.Fase = 1 And x.Reapreciação <> "")

                    Dim ReapValor As String = ""

                    If examesDiscAluno IsNot Nothing Then
                        ' Same scaling as exam points, e.g. a reappraisal of "128" gives 12.8 and
                        ' then 13, with var holding 128.
                        ReapValor = _UtilService.IfZeroReturnEmptyValue(Math.Round(Math.Round(_UtilService.CDouble(examesDiscAluno.Reapreciação), MidpointRounding.AwayFromZero) / 10, MidpointRounding.AwayFromZero))
                        var = _UtilService.IfZeroReturnEmptyValue(Math.Round(_UtilService.CDouble(examesDiscAluno.Reapreciação), MidpointRounding.AwayFromZero))

                        If ponderacaoExame Then
                            Cfd = Math.Round(((CDec(cifValue) * 0.75D) + (CDec(_UtilService.CDouble(ReapValor)) * 0.25D)), MidpointRounding.AwayFromZero)
                        Else
                            Cfd = Math.Round(((CDec(cifValue) * 0.7D) + (CDec(_UtilService.CDouble(ReapValor)) * 0.3D)), MidpointRounding.AwayFromZero)
                        End If

                        ' A non-internal reappraisal likewise replaces the blend and zeroes
                        ' cifValue, which stops the phase-2 and phase-3 blocks for this row.
                        If examesDiscAluno.Interno = False Then
                            Cfd = ReapValor
                            cifValue = 0
                        End If

                        ' Unlike the exam blocks, the add sits inside the found-exam test; the
                        ' outcome matches because ReapValor stays empty when nothing is found.
                        If notaExame And ReapValor <> "" Then
                            listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(idDisciplina, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                                 fkTipoDisciplina, idCurso, idTurma, row.Try(EstruturaTabelas.Disciplina.Columns.NomeExtenso) & sufixoLingua & " (Reap. 1ª Fase)", row.Try(EstruturaTabelas.MatrizCurricular.Columns.Categoria), Cfd, ReapValor, cifValue, var, True))
                        End If
                    End If

                End If

                ' Phase 2 repeats the phase-1 computation on the first exam with Fase = 2. It runs
                ' only if no earlier block in this row met a non-internal exam, since that would
                ' have zeroed cifValue.
                If tipo.Contains("2F") And cifValue >= 10 Then

                    Dim examesDiscAluno As EstruturaTabelas.ExameSecundario = listExames.Find(Function(x) x.Fase = 2)

                    Dim ExameValor As String = ""

                    If examesDiscAluno IsNot Nothing Then
                        ExameValor = _UtilService.IfZeroReturnEmptyValue(Math.Round(Math.Round(_UtilService.CDouble(examesDiscAluno.ExamePontos.ToString()), MidpointRounding.AwayFromZero) / 10, MidpointRounding.AwayFromZero))
                        var = _UtilService.IfZeroReturnEmptyValue(Math.Round(_UtilService.CDouble(examesDiscAluno.ExamePontos.ToString()), MidpointRounding.AwayFromZero).ToString())

                        ' The blend is recomputed from cifValue, not from any Cfd an earlier block
                        ' left, so phase 2 never stacks on phase 1. With cifValue 12 and exam 8: 9
                        ' + 2 = 11 at 75/25, and 8.4 + 2.4 = 10.8, rounded to 11, at 70/30.
                        If ponderacaoExame Then
                            Cfd = Math.Round(((CDec(cifValue) * 0.75D) + (CDec(_UtilService.CDouble(ExameValor)) * 0.25D)), MidpointRounding.AwayFromZero)
                        Else
                            Cfd = Math.Round(((CDec(cifValue) * 0.7D) + (CDec(_UtilService.CDouble(ExameValor)) * 0.3D)), MidpointRounding.AwayFromZero)
                        End If

                        If examesDiscAluno.Interno = False Then
                            Cfd = ExameValor
                            cifValue = 0
                        End If
                    End If

                    ' The "(Exame 2ª Fase)" suffix tells this line apart from the phase-1 line of
                    ' the same discipline; both appear when both codes were requested and both
                    ' exams exist.
                    If notaExame And ExameValor <> "" Then
                        listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(idDisciplina, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                             fkTipoDisciplina, idCurso, idTurma, row.Try(EstruturaTabelas.Disciplina.Columns.NomeExtenso) & sufixoLingua & " (Exame 2ª Fase)", row.Try(EstruturaTabelas.MatrizCurricular.Columns.Categoria), Cfd, ExameValor, cifValue, var, True))
                    End If

                End If

                ' Phase-2 reappraisal, chosen like phase 1 by a non-empty Reapreciação, here on a
                ' Fase = 2 exam.
                If tipo.Contains("2R") And cifValue >= 10 Then
                    Dim examesDiscAluno As EstruturaTabelas.ExameSecundario = listExames.Find(Function(x) x.Fase = 2 And x.Reapreciação <> "")

                    Dim ReapValor As String = ""

                    If examesDiscAluno IsNot Nothing Then
                        ReapValor = _UtilService.IfZeroReturnEmptyValue(Math.Round(Math.Round(_UtilService.CDouble(examesDiscAluno.Reapreciação), MidpointRounding.AwayFromZero) / 10, MidpointRounding.AwayFromZero))
                        var = _UtilService.IfZeroReturnEmptyValue(Math.Round(_UtilService.CDouble(examesDiscAluno.Reapreciação), MidpointRounding.AwayFromZero))

                        If ponderacaoExame Then
                            Cfd = Math.Round(((CDec(cifValue) * 0.75D) + (CDec(_UtilService.CDouble(ReapValor)) * 0.25D)), MidpointRounding.AwayFromZero)
                        Else
                            Cfd = Math.Round(((CDec(cifValue) * 0.7D) + (CDec(_UtilService.CDouble(ReapValor)) * 0.3D)), MidpointRounding.AwayFromZero)
                        End If

                        If examesDiscAluno.Interno = False Then
                            Cfd = ReapValor
                            cifValue = 0
                        End If

                        If notaExame And ReapValor <> "" Then
                            listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(idDisciplina, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                                 fkTipoDisciplina, idCurso, idTurma, row.Try(EstruturaTabelas.Disciplina.Columns.NomeExtenso) & sufixoLingua & " (Reap. 2ª Fase)", row.Try(EstruturaTabelas.MatrizCurricular.Columns.Categoria), Cfd, ReapValor, cifValue, var, True))
                        End If
                    End If
                End If

                ' Phase 3 is handled for curricular disciplines only; the external passes further
                ' down cover phases 1 and 2.
                If tipo.Contains("3F") And cifValue >= 10 Then

                    Dim examesDiscAluno As EstruturaTabelas.ExameSecundario = listExames.Find(Function(x) x.Fase = 3)

                    Dim ExameValor As String = ""

                    If examesDiscAluno IsNot Nothing Then
                        ' Points 95 give 9.5, rounded away from zero to 10, while 94 give 9.4 and
                        ' then 9.
                        ExameValor = _UtilService.IfZeroReturnEmptyValue(Math.Round(Math.Round(_UtilService.CDouble(examesDiscAluno.ExamePontos.ToString()), MidpointRounding.AwayFromZero) / 10, MidpointRounding.AwayFromZero))
                        var = _UtilService.IfZeroReturnEmptyValue(Math.Round(_UtilService.CDouble(examesDiscAluno.ExamePontos.ToString()), MidpointRounding.AwayFromZero).ToString())

                        If ponderacaoExame Then
                            Cfd = Math.Round(((CDec(cifValue) * 0.75D) + (CDec(_UtilService.CDouble(ExameValor)) * 0.25D)), MidpointRounding.AwayFromZero)
                        Else
                            Cfd = Math.Round(((CDec(cifValue) * 0.7D) + (CDec(_UtilService.CDouble(ExameValor)) * 0.3D)), MidpointRounding.AwayFromZero)
                        End If

                        ' Zeroing cifValue here only affects the 3R block that still follows.
                        If examesDiscAluno.Interno = False Then
                            Cfd = ExameValor
                            cifValue = 0

                        End If
                    End If
                    If notaExame And ExameValor <> "" Then
                        listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(idDisciplina, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                            fkTipoDisciplina, idCurso, idTurma, row.Try(EstruturaTabelas.Disciplina.Columns.NomeExtenso) & sufixoLingua & " (Exame 3ª Fase)", row.Try(EstruturaTabelas.MatrizCurricular.Columns.Categoria), Cfd, ExameValor, cifValue, var, True))
                    End If

                End If

                ' Last block of the row; a cifValue zeroed by any earlier block keeps it from
                ' running.
                If tipo.Contains("3R") And cifValue >= 10 Then

                    Dim examesDiscAluno As EstruturaTabelas.ExameSecundario = listExames.Find(Function(x) x.Fase = 3 And x.Reapreciação <> "")

                    Dim ReapValor As String = ""

                    If examesDiscAluno IsNot Nothing Then
                        ReapValor = _UtilService.IfZeroReturnEmptyValue(Math.Round(Math.Round(_UtilService.CDouble(examesDiscAluno.Reapreciação), MidpointRounding.AwayFromZero) / 10, MidpointRounding.AwayFromZero))
                        var = _UtilService.IfZeroReturnEmptyValue(Math.Round(_UtilService.CDouble(examesDiscAluno.Reapreciação), MidpointRounding.AwayFromZero))

                        If ponderacaoExame Then
                            Cfd = Math.Round(((CDec(cifValue) * 0.75D) + (CDec(_UtilService.CDouble(ReapValor)) * 0.25D)), MidpointRounding.AwayFromZero)
                        Else
                            Cfd = Math.Round(((CDec(cifValue) * 0.7D) + (CDec(_UtilService.CDouble(ReapValor)) * 0.3D)), MidpointRounding.AwayFromZero)
                        End If

                        If examesDiscAluno.Interno = False Then
                            Cfd = ReapValor
                            cifValue = 0
                        End If


                        If notaExame And ReapValor <> "" Then
                            listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(idDisciplina, row.Try(EstruturaTabelas.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                                 fkTipoDisciplina, idCurso, idTurma, row.Try(EstruturaTabelas.Disciplina.Columns.NomeExtenso) & sufixoLingua & " (Reap. 3ª Fase)", row.Try(EstruturaTabelas.MatrizCurricular.Columns.Categoria), Cfd, ReapValor, cifValue, var, True))
                        End If
                    End If

                End If

            Next

            ' External exams are read afresh from the exam table rather than from the
            ' per-discipline list, and they are added after all curricular lines.
            If externos Then
                ' Prefixing the first column with DISTINCT makes the select distinct over all
                ' listed columns, collapsing identical rows the two DisciplinaENE joins can
                ' produce. The filters keep non-internal exams of this school year and student
                ' with ingresso 0.
                Dim examesExternos As DataTable = EstruturaTabelas.DB.Select("DISTINCT " & EstruturaTabelas.ExameSecundario.Columns.AnoLectivo,
                                                             EstruturaTabelas.ExameSecundario.Columns.CodDisciplina,
                                                             EstruturaTabelas.ExameSecundario.Columns.CodExame,
                                                             EstruturaTabelas.ExameSecundario.Columns.ExamePontos,
                                                             EstruturaTabelas.ExameSecundario.Columns.ExameValores,
                                                             EstruturaTabelas.ExameSecundario.Columns.Fase,
                                                             EstruturaTabelas.ExameSecundario.Columns.Final,
                                                             EstruturaTabelas.ExameSecundario.Columns.Ingresso,
                                                             EstruturaTabelas.ExameSecundario.Columns.Outras,
                                                             EstruturaTabelas.ExameSecundario.Columns.Reapreciação,
                                                             EstruturaTabelas.DisciplinaENE.Columns.Fk_Disciplina).
                                                             From(EstruturaTabelas.ExameSecundario.Schema).
                                                            InnerJoin(EstruturaTabelas.LigacaoExameDisciplinaENE.CodExameColumn, EstruturaTabelas.ExameSecundario.CodExameColumn).
                                                            InnerJoin(EstruturaTabelas.DisciplinaENE.Pk_DisciplinaEnesColumn, EstruturaTabelas.LigacaoExameDisciplinaENE.Fk_DisciplinaENESColumn).
                                                            Where(EstruturaTabelas.ExameSecundario.Columns.Interno).IsEqualTo(0).
                                                            And(EstruturaTabelas.ExameSecundario.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                                            And(EstruturaTabelas.ExameSecundario.Columns.Fk_Aluno).IsEqualTo(matricula.Fk_Aluno).
                                                            And(EstruturaTabelas.ExameSecundario.Columns.Ingresso).IsEqualTo(0).ExecuteDataSet().Tables(0)

                If tipo.Contains("1F") Then
                    ' DataTable.Select filters the in-memory result by phase without another
                    ' query.
                    Dim examesFinaisDoAluno() As DataRow = examesExternos.Select(EstruturaTabelas.ExameSecundario.Columns.Fase & " = 1")

                    For Each row As DataRow In examesFinaisDoAluno

                        ' The discipline is loaded through the linked Fk_Disciplina, defaulting to
                        ' 0 when the column has no value.
                        Dim disc As New EstruturaTabelas.Disciplina(row.Try(EstruturaTabelas.DisciplinaENE.Columns.Fk_Disciplina, 0))
                        Dim exame As Integer = row.Try(EstruturaTabelas.ExameSecundario.Columns.ExamePontos, 0)

                        ' Rows without positive points are left out.
                        If exame <= 0 Then
                            Continue For
                        End If

                        ' Group, type, course and class are passed as 0 because the exam is not
                        ' tied to this enrolment's curriculum; ExameValores fills both grade
                        ' positions and the raw points go last before the flag.
                        listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(disc.Pk_Disciplina, 0, 0, 0, 0, disc.NomeExtenso & " (Ext. 1ª Fase)", "", row.Try(EstruturaTabelas.ExameSecundario.Columns.ExameValores, 0), row.Try(EstruturaTabelas.ExameSecundario.Columns.ExameValores, 0), "", exame, True))
                    Next
                End If

                If tipo.Contains("2F") Then
                    Dim examesFinaisDoAluno() As DataRow = examesExternos.Select(EstruturaTabelas.ExameSecundario.Columns.Fase & " = 2")

                    For Each row As DataRow In examesFinaisDoAluno

                        Dim disc As New EstruturaTabelas.Disciplina(row.Try(EstruturaTabelas.DisciplinaENE.Columns.Fk_Disciplina, 0))
                        Dim exame As Integer = row.Try(EstruturaTabelas.ExameSecundario.Columns.ExamePontos, 0)

                        If exame <= 0 Then
                            Continue For
                        End If

                        listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(disc.Pk_Disciplina, 0, 0, 0, 0, disc.NomeExtenso & " (Ext. 2ª Fase)", "", row.Try(EstruturaTabelas.ExameSecundario.Columns.ExameValores, 0), row.Try(EstruturaTabelas.ExameSecundario.Columns.ExameValores, 0), "", exame, True))
                    Next
                End If

                ' Reappraisal rows require a non-empty Reapreciação and take that text as the
                ' integer points instead of ExamePontos.
                If tipo.Contains("1R") Then
                    Dim examesFinaisDoAluno() As DataRow = examesExternos.Select(EstruturaTabelas.ExameSecundario.Columns.Fase & " = 1 AND " & EstruturaTabelas.ExameSecundario.Columns.Reapreciação & " <> ''")

                    For Each row As DataRow In examesFinaisDoAluno

                        Dim disc As New EstruturaTabelas.Disciplina(row.Try(EstruturaTabelas.DisciplinaENE.Columns.Fk_Disciplina, 0))
                        Dim exame As Integer = row.Try(EstruturaTabelas.ExameSecundario.Columns.Reapreciação, 0)

                        If exame <= 0 Then
                            Continue For
                        End If

                        listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(disc.Pk_Disciplina, 0, 0, 0, 0, disc.NomeExtenso & " (Reap. 1ª Fase)", "", row.Try(EstruturaTabelas.ExameSecundario.Columns.ExameValores, 0), row.Try(EstruturaTabelas.ExameSecundario.Columns.ExameValores, 0), "", exame, True))
                    Next
                End If

                ' Phase-2 reappraisals follow the same pattern as the phase-1 ones above.
                If tipo.Contains("2R") Then
                    Dim examesFinaisDoAluno() As DataRow = examesExternos.Select(EstruturaTabelas.ExameSecundario.Columns.Fase & " = 2 AND " & EstruturaTabelas.ExameSecundario.Columns.Reapreciação & " <> ''")

                    For Each row As DataRow In examesFinaisDoAluno

                        Dim disc As New EstruturaTabelas.Disciplina(row.Try(EstruturaTabelas.DisciplinaENE.Columns.Fk_Disciplina, 0))
                        Dim exame As Integer = row.Try(EstruturaTabelas.ExameSecundario.Columns.Reapreciação, 0)

                        If exame <= 0 Then
                            Continue For
                        End If

                        listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(disc.Pk_Disciplina, 0, 0, 0, 0, disc.NomeExtenso & " (Reap. 2ª Fase)", "", row.Try(EstruturaTabelas.ExameSecundario.Columns.ExameValores, 0), row.Try(EstruturaTabelas.ExameSecundario.Columns.ExameValores, 0), "", exame, True))
                    Next
                End If

            End If

            ' Exams with the ingresso flag set get their own query, and their lines carry no phase
            ' suffix, so the printed name does not show the phase.
            If comIngresso Then
                ' Identical to the external query above except that it keeps Ingresso <> 0.
                Dim examesExternosComIngresso As DataTable = EstruturaTabelas.DB.Select("DISTINCT " & EstruturaTabelas.ExameSecundario.Columns.AnoLectivo,
                                                             EstruturaTabelas.ExameSecundario.Columns.CodDisciplina,
                                                             EstruturaTabelas.ExameSecundario.Columns.CodExame,
                                                             EstruturaTabelas.ExameSecundario.Columns.ExamePontos,
                                                             EstruturaTabelas.ExameSecundario.Columns.ExameValores,
                                                             EstruturaTabelas.ExameSecundario.Columns.Fase,
                                                             EstruturaTabelas.ExameSecundario.Columns.Final,
                                                             EstruturaTabelas.ExameSecundario.Columns.Ingresso,
                                                             EstruturaTabelas.ExameSecundario.Columns.Outras,
                                                             EstruturaTabelas.ExameSecundario.Columns.Reapreciação,
                                                             EstruturaTabelas.DisciplinaENE.Columns.Fk_Disciplina).
                                                             From(EstruturaTabelas.ExameSecundario.Schema).
                                                            InnerJoin(EstruturaTabelas.LigacaoExameDisciplinaENE.CodExameColumn, EstruturaTabelas.ExameSecundario.CodExameColumn).
                                                            InnerJoin(EstruturaTabelas.DisciplinaENE.Pk_DisciplinaEnesColumn, EstruturaTabelas.LigacaoExameDisciplinaENE.Fk_DisciplinaENESColumn).
                                                            Where(EstruturaTabelas.ExameSecundario.Columns.Interno).IsEqualTo(0).
                                                            And(EstruturaTabelas.ExameSecundario.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                                            And(EstruturaTabelas.ExameSecundario.Columns.Fk_Aluno).IsEqualTo(matricula.Fk_Aluno).
                                                            And(EstruturaTabelas.ExameSecundario.Columns.Ingresso).IsNotEqualTo(0).ExecuteDataSet().Tables(0)

                If tipo.Contains("1F") Then
                    Dim examesFinaisDoAluno() As DataRow = examesExternosComIngresso.Select(EstruturaTabelas.ExameSecundario.Columns.Fase & " = 1")

                    For Each row As DataRow In examesFinaisDoAluno

                        Dim disc As New EstruturaTabelas.Disciplina(row.Try(EstruturaTabelas.DisciplinaENE.Columns.Fk_Disciplina, 0))
                        Dim exame As Integer = row.Try(EstruturaTabelas.ExameSecundario.Columns.ExamePontos, 0)

                        If exame <= 0 Then
                            Continue For
                        End If

                        ' "--" fills the grade positions, and the extra trailing True goes to the
                        ' constructor overload that takes one more flag.
                        listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(disc.Pk_Disciplina, 0, 0, 0, 0, disc.NomeExtenso, "", "--", row.Try(EstruturaTabelas.ExameSecundario.Columns.ExameValores, 0), "--", exame, True, True))
                    Next
                End If

                If tipo.Contains("2F") Then
                    Dim examesFinaisDoAluno() As DataRow = examesExternosComIngresso.Select(EstruturaTabelas.ExameSecundario.Columns.Fase & " = 2")

                    For Each row As DataRow In examesFinaisDoAluno

                        Dim disc As New EstruturaTabelas.Disciplina(row.Try(EstruturaTabelas.DisciplinaENE.Columns.Fk_Disciplina, 0))
                        Dim exame As Integer = row.Try(EstruturaTabelas.ExameSecundario.Columns.ExamePontos, 0)

                        If exame <= 0 Then
                            Continue For
                        End If

                        listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(disc.Pk_Disciplina, 0, 0, 0, 0, disc.NomeExtenso, "", "--", row.Try(EstruturaTabelas.ExameSecundario.Columns.ExameValores, 0), "--", exame, True, True))
                    Next
                End If

                If tipo.Contains("1R") Then
                    Dim examesFinaisDoAluno() As DataRow = examesExternosComIngresso.Select(EstruturaTabelas.ExameSecundario.Columns.Fase & " = 1 AND " & EstruturaTabelas.ExameSecundario.Columns.Reapreciação & " <> ''")

                    For Each row As DataRow In examesFinaisDoAluno

                        Dim disc As New EstruturaTabelas.Disciplina(row.Try(EstruturaTabelas.DisciplinaENE.Columns.Fk_Disciplina, 0))
                        Dim exame As Integer = row.Try(EstruturaTabelas.ExameSecundario.Columns.Reapreciação, 0)

                        If exame <= 0 Then
                            Continue For
                        End If

                        ' Reappraisal points are turned into a grade here, e.g. 125 becomes 12.5
                        ' and then 13; the exam lines above pass ExameValores instead.
                        Dim reapVal As Double = System.Math.Round(exame / 10, MidpointRounding.AwayFromZero)

                        listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(disc.Pk_Disciplina, 0, 0, 0, 0, disc.NomeExtenso, "", "--", reapVal, "--", exame, True, True))
                    Next
                End If

                If tipo.Contains("2R") Then

                    Dim examesFinaisDoAluno() As DataRow = examesExternosComIngresso.Select(EstruturaTabelas.ExameSecundario.Columns.Fase & " = 2 AND " & EstruturaTabelas.ExameSecundario.Columns.Reapreciação & " <> ''")

                    For Each row As DataRow In examesFinaisDoAluno

                        Dim disc As New EstruturaTabelas.Disciplina(row.Try(EstruturaTabelas.DisciplinaENE.Columns.Fk_Disciplina, 0))
                        Dim exame As Integer = row.Try(EstruturaTabelas.ExameSecundario.Columns.Reapreciação, 0)

                        If exame <= 0 Then
                            Continue For
                        End If

                        ' Same conversion for phase 2, e.g. 104 becomes 10.4 and then 10.
                        Dim reapVal As Double = System.Math.Round(exame / 10, MidpointRounding.AwayFromZero)

                        listaDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplinaImpressaoS6(disc.Pk_Disciplina, 0, 0, 0, 0, disc.NomeExtenso, "", "--", reapVal, "--", exame, True, True))
                    Next
                End If
            End If

            ' The order is: for each discipline in curriculum order its subject, final and phase
            ' lines, then external exams grouped as 1F, 2F, 1R, 2R, then ingresso exams in the
            ' same grouping.
            Return listaDisciplinas

        End Function

#End Region

    End Class

End Namespace
