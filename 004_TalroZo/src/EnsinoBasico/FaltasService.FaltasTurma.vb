' Builds a per-subject absence summary for one student in one class, and saves the maximum-absence
' limit of a curricular offer. PreencheFaltasAlunoTurma loads the student's subject lines,
' optionally widened to the paired class of a CEF or Vocacional course. It then totals absence
' records up to a date by student, curricular matrix and absence type. These totals are combined
' with recovered-absence totals and a per-level limit into DTO rows, and curricular additions are
' appended after them. GravaNumeroMaximoFaltas resolves the curricular offer from a shift offer
' and delegates to GravaNumeroMaximoFaltas_OfertaCurricular, which logs the record before changing
' it.
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports Telerik.Reporting.Parameters
Imports InovarDal.DALPAE
Imports InovarDal

Imports TalroZo.PAEService
Imports System.Data.SqlClient
Imports System.Web
Imports System.Data
Imports InovarDal.DataStructRegular
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
    Partial Public Class FaltasService


        ''' <summary>
        ''' Returns one DTO per subject line of pkTurma, followed by one per curricular addition
        ''' when requested. Absence values are counts, or hours rounded to two decimals when
        ''' calculaPelasHoras is set. Only absences dated on or before dia are counted.
        ''' </summary>
        Public Function PreencheFaltasAlunoTurma(dia As Date, pkMatricula As Integer, pkTurma As Integer, carregaAdicaoCurricular As Boolean, acores As Boolean, agrupaCEF As Boolean, calculaPelasHoras As Boolean, UsaMX_CEF_Manual As Boolean) As List(Of TalroZo.DALDTOs.DTOFaltasAlunoDirectorTurma)
            Dim result As New List(Of TalroZo.DALDTOs.DTOFaltasAlunoDirectorTurma)

            Dim utilService As New TalroZo.GLOBAL_.UtilService
            Dim _UtilService As New UtilService
            Dim estatutoAlunoService As New EstatutoAlunoService
            Dim matriculaService As New MatriculaService
            Dim matriculaServiceVOC As New TalroZo.EnsinoBasico.Vocacional.MatriculaService

            ' Both lists start with the requested values and are lists so the paired
            ' CEF/Vocacional class and enrolment can be appended before querying.
            Dim pkMatriculas As List(Of Integer) = {pkMatricula}.ToList()
            Dim pkTurmas As List(Of Integer) = {pkTurma}.ToList()

            Dim _TurmaService As New TurmaServiceNovoLayout

            ' The CEF and Vocacional entries are read by key here and again in the row loop, so
            ' the returned dictionary must contain both.
            Dim vectorNiveis As Dictionary(Of NivelEnsino, Boolean) = _TurmaService.VerificaAnoTurmaPelaTurma(pkTurma)


            If agrupaCEF Then
                If vectorNiveis(NivelEnsino.CEF) _
                   OrElse vectorNiveis(NivelEnsino.Vocacional) Then
                    Dim srvTurmas As New TurmaService
                    ' The code treats the first element as the other class and the last as the
                    ' other enrolment. With a single element both lists get the same value, and an
                    ' empty list makes First throw.
                    Dim pks As List(Of Integer) = srvTurmas.Get_TurmaAndMatriculaDoutroAnoDoCursoCEFOuVOC(pkMatricula)
                    pkTurmas.Add(pks.First())
                    pkMatriculas.Add(pks.Last())
                End If
            End If

            ' Loads every subject line of the enrolments in the chosen classes, skipping situation
            ' 5. The left join leaves Fk_TipoDisciplina null for matrices without a
            ' correspondence. The ORDER BY on the matrix order fixes the order of the result rows.
            Dim dtDisciplinas As DataTable = SQL.Q(
                SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.NomeExtenso + " AS NomeExtenso",
                                                  DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina + " AS Pk_Disciplina",
                                                  DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula + " AS Pk_LinhaMatricula",
                                                  DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula + " AS Fk_SituacaoMatricula",
                                                  DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " AS Fk_GrupoOpcaoDisciplinar",
                                                  DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular + " AS PK_MatrizCurricular",
                                                  DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno + " AS Pk_OfertaTurno",
                                                  DALENSINOBASICO.OfertaCurricular.Columns.CargaHorariaSemanal + " AS CargaHorariaSemanal",
                                                  DALENSINOBASICO.OfertaCurricular.Columns.MaximoFaltas + " MaximoFaltas",
                                                  DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName + " FK_Turma",
                                                  DALENSINOBASICO.Matricula.Columns.Fk_Aluno + " FK_Aluno",
                                                  DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).
                        From(DALENSINOBASICO.LinhaMatricula.Schema).
                        InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                        InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                        InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                        InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                        InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                        BuildSqlStatement() _
                        + " WHERE " + DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(pkMatriculas, "") _
                        + " AND " + DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5" _
                        + " AND " + DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(pkTurmas, "") _
                        + " ORDER BY " + DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName,
                SQL.EmptyParam)


            ' Selects one row per absence record with its matrix, type, student, date and
            ' start/end times. The WHERE clause is appended after the builder output.
            Dim qry As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular,
                                                  DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta,
                                                  DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
                                                  DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta,
                                                  DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio,
                                                  DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo).
                        From(DALENSINOBASICO.MatriculaFaltum.Schema).
                        InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).
                        InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
                        InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                        InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).
                        BuildSqlStatement()

            ' The date comparison is inclusive and uses the @dia parameter bound below, so the
            ' cutoff is never concatenated into the SQL.
            qry &= " WHERE " & New TalroZo.GLOBAL_.UtilService().SQLDateLessOrEqual(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta, "@dia")
            ' Absences are limited to the subject lines found above, which include the paired
            ' class's lines when agrupaCEF applied.
            qry &= " AND " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(dtDisciplinas.Distinct("Pk_LinhaMatricula"), "")


            ' dia.Date drops the time part, so a cutoff passed with a time still covers that whole
            ' day.
            Dim dtTotalFaltas As DataTable = SQL.Q(BdItem.ENSINO_BASICO, qry, SQL.Parameter("dia", dia.Date))

            ' Records with a missing start or end time default to 00:00, so each still counts as
            ' one absence with no duration.
            Dim linqFaltas = From r In dtTotalFaltas.Rows.Cast(Of DataRow)()
                             Let fkAluno = r.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)
                             Let fkMatrizCurricular = r.Try(DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular, 0)
                             Let fkTipoFalta = r.Try(DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta, 0)
                             Let duracao = TalroZo.GLOBAL_.UtilService.CalculaDiferencaEntreHoras(r.Try(Of String)(DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio, "00:00"),
                                                                                                        r.Try(Of String)(DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo, "00:00"))
                             Group duracao By key = New With {Key fkAluno, Key fkMatrizCurricular, Key fkTipoFalta} Into totais = Group

            ' Reduces each group to a count and an hour total, for example three 50‑minute
            ' absences give TotalFaltas 3 and TotalHoras 2.5.
            Dim totaisLinhasFaltas =
                linqFaltas.[Select](Function(x)
                                        Return New With {.FK_Aluno = x.key.fkAluno,
                                                         .Fk_MatrizCurricular = x.key.fkMatrizCurricular,
                                                         .FK_TipoFalta = x.key.fkTipoFalta,
                                                         .TotalFaltas = x.totais.Count(),
                                                         .TotalHoras = Math.Round(x.totais.Aggregate(TimeSpan.Zero, Function(total As TimeSpan, ts As TimeSpan) total + ts).TotalHours, 2)}
                                    End Function).
                ToList()

            ' Situation ids from additions and subject lines are gathered so one HashSituacao call
            ' can resolve every abbreviation used below.
            Dim _ListaDisciplinasComSituacao As New List(Of Integer)
            ' When carregaAdicaoCurricular is false this stays an empty table, so the additions
            ' loop at the end adds nothing.
            Dim dtAdicao As New DataTable

            If carregaAdicaoCurricular Then
                dtAdicao = DALENSINOBASICO.DB.Select(
                    DALENSINOBASICO.Disciplina.Columns.NomeExtenso + " AS NomeExtenso",
                                                  DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina + " AS Pk_Disciplina",
                                                  DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_SituacaoMatricula + " AS Fk_SituacaoMatricula",
                                                  DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo + " AS FI1P",
                                                  DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo + " AS FI2P",
                                                  DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo + " AS FI3P",
                                                  DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo + " AS FJ1P",
                                                  DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo + " AS FJ2P",
                                                  DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo + " AS FJ3P").
                    From(DALENSINOBASICO.AdicaoCurriculoAluno.Schema).
                    InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_DisciplinaColumn).
                    Where(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Matricula).In(pkMatriculas).
                    ExecuteDataSet().Tables(0)

                ' UnNullify runs before the loop that applies CInt to the FI/FJ period columns,
                ' which would fail on DBNull.
                dtAdicao.UnNullify()
                _ListaDisciplinasComSituacao.AddRange(dtAdicao.Distinct("Fk_SituacaoMatricula"))
            End If

            _ListaDisciplinasComSituacao.AddRange(dtDisciplinas.Distinct("Fk_SituacaoMatricula"))

            Dim _HashSituacao As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = UtilService.HashSituacao(_ListaDisciplinasComSituacao)

            ' Only lines of the requested class become rows. Lines of a paired class were needed
            ' only to widen the absence query.
            Dim rows As DataRow() = dtDisciplinas.Select("FK_Turma = " & pkTurma)

            Dim _DadosExtraTurmaService As New DadosExtraTurmaService
            ' This config supplies the lesson length used to convert recovered absences to time,
            ' and the flag that gates recovery for additions.
            Dim _configTurmaSumario As ConfigTurmaSumario = _DadosExtraTurmaService.[Get](Of ConfigTurmaSumario)(pkTurma)

            Dim pkMatrizesCurricularesGrupoAlunoActual As List(Of Integer) = rows.Distinct("PK_MatrizCurricular").ToList()

            ' Recovered totals are fetched only for the requested enrolment, not the paired one,
            ' and only for the matrices of this class.
            Dim listaMesmasDisciplinaNOutroAno As List(Of TotalFaltasRecuperadas) = estatutoAlunoService.DaTotalFaltasRecuperadasByMatriculas(New List(Of Integer)({pkMatricula}), pkMatrizesCurricularesGrupoAlunoActual, _configTurmaSumario.MinutosTempoLectivo)
            ' Keys take the form enrolment_matrix, for example enrolment 12 with matrix 34 gives
            ' "12_34". The same format is rebuilt in the loop.
            Dim totalPorMatriculaDisciplina As ILookup(Of String, TotalFaltasRecuperadas) = listaMesmasDisciplinaNOutroAno.ToLookup(Function(x) String.Format("{0}_{1}", x.IdMatricula, x.IdMatrizCurricular))


            For Each row In rows

                Dim pkLinhaMatricula As Integer = row.Try("Pk_LinhaMatricula", 0)
                Dim pkMatrizCurricular As Integer = row.Try("PK_MatrizCurricular", 0)
                Dim tipoDisciplina As Integer = row.Try(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)

                Dim pkAluno As Integer = row.Try("FK_Aluno", 0)

                ' Maps each absence type to its (count, hours) pair for this student and matrix.
                ' The grouping key already makes types unique within the pair.
                Dim FIL As Dictionary(Of Integer, Tuple(Of Integer, Double)) = totaisLinhasFaltas.Where(Function(k) k.FK_Aluno = pkAluno AndAlso k.Fk_MatrizCurricular = pkMatrizCurricular).
                    ToDictionaryKeepLast(Function(k) k.FK_TipoFalta, Function(v) Tuple.Create(v.TotalFaltas, v.TotalHoras))

                ' Picks hours or count for one absence type. A type with no records yields 0.
                Dim tooc = Function(df As Dictionary(Of Integer, Tuple(Of Integer, Double)), filtroFalta As TipoFaltaEnum, porHoras As Boolean) As Double
                               Return If(porHoras,
                                             df.Try(CInt(filtroFalta), Tuple.Create(0, 0.0)).Item2,
                                             df.Try(CInt(filtroFalta), Tuple.Create(0, 0.0)).Item1
                                         )

                           End Function

                Dim f1 As Double = tooc(FIL, TipoFaltaEnum.FI, calculaPelasHoras)
                Dim f2 As Double = tooc(FIL, TipoFaltaEnum.FM, calculaPelasHoras)
                Dim f3 As Double = tooc(FIL, TipoFaltaEnum.FD, calculaPelasHoras)
                Dim f4 As Double = tooc(FIL, TipoFaltaEnum.FJ, calculaPelasHoras)
                Dim f6 As Double = tooc(FIL, TipoFaltaEnum.FP, calculaPelasHoras)
                Dim f9 As Double = tooc(FIL, TipoFaltaEnum.TPC, calculaPelasHoras)
                ' The offer's stored limit is the default. Vocacional is checked first, so it wins
                ' if both level flags are set. CEF keeps the stored value when UsaMX_CEF_Manual is
                ' true.
                Dim maximoFaltas As Double = row.Try("MaximoFaltas", 0.0)

                If (vectorNiveis(NivelEnsino.Vocacional)) Then
                    maximoFaltas = matriculaServiceVOC.ListarMaximoFaltasAoModulosFrequentados(pkMatrizCurricular, pkMatricula)
                ElseIf (vectorNiveis(NivelEnsino.CEF)) Then
                    If Not UsaMX_CEF_Manual Then
                        maximoFaltas = New UtilService().DaNumeroMaximoFaltas_CEF(pkMatrizCurricular, pkTurma, calculaPelasHoras)
                    End If
                End If


                ' A missing situation falls back to 1. The id must exist in the lookup, or the
                ' indexer throws.
                Dim Situacao As String = _HashSituacao(row.Try("FK_SituacaoMatricula", 1)).Abreviatura

                ' CInt on the raw field requires FK_GrupoOpcaoDisciplinar to be non-null for every
                ' line.
                Dim pkGrupoDisciplinar As Integer = CInt(row("FK_GrupoOpcaoDisciplinar"))

                Dim nomeDisciplina As String = CStr(row("NomeExtenso")) & UtilService.ConstroiGrupoOpcaoDisciplinar(pkGrupoDisciplinar, False)

                ' Para transferencia de turma
                Dim totalFI As Double = 0
                Dim totalFJ As Double = 0

                ' A lookup returns an empty sequence for an unknown key, so FirstOrDefault yields
                ' Nothing and both totals stay 0.
                If Not (totalPorMatriculaDisciplina Is Nothing) Then
                    Dim totaisRecuperados As TotalFaltasRecuperadas = totalPorMatriculaDisciplina(String.Format("{0}_{1}", pkMatricula, pkMatrizCurricular)).FirstOrDefault()

                    If totaisRecuperados IsNot Nothing Then
                        totalFI = If(calculaPelasHoras, Math.Round(totaisRecuperados.TotalHorasFI.TotalHours, 2), totaisRecuperados.TotalFI)

                        totalFJ = If(calculaPelasHoras, Math.Round(totaisRecuperados.TotalHorasFJ.TotalHours, 2), totaisRecuperados.TotalFJ)
                    End If
                End If


                ' The absence values go in the order FI, FJ, FD, FM rather than the order they
                ' were computed, followed by FP and TPC later in the list. Any change to the DTO
                ' constructor must keep this mapping.
                result.Add(New TalroZo.DALDTOs.DTOFaltasAlunoDirectorTurma(nomeDisciplina, Situacao, f1, f4, f3, f2, 0, maximoFaltas, row.Try("PK_Disciplina", 0), pkLinhaMatricula, pkGrupoDisciplinar, row.Try("Pk_OfertaTurno", 0), totalFI, totalFJ, f6, f9, pkMatrizCurricular, "", tipoDisciplina))


            Next

            ' Each addition's absences come from stored per-period columns, not from absence
            ' records.
            For Each row As DataRow In dtAdicao.Rows
                Dim Situacao As String = _HashSituacao(row.Try("Fk_SituacaoMatricula", 1)).Abreviatura

                Dim f1 As Integer = 0, f2 As Integer = 0

                ' Sums the three periods, for example FI1P 2, FI2P 0 and FI3P 1 give f1 = 3.
                For i As Integer = 1 To 3
                    f1 += CInt(row("FI" & i & "P"))
                    f2 += CInt(row("FJ" & i & "P"))
                Next

                Dim pkMatrizCurricular As Integer

                ' Additions carry only a discipline, so the matrix is resolved from the enrolment
                ' and discipline for the recovery lookup and the DTO.
                pkMatrizCurricular = matriculaService.DaIDMatrizCurricularPelaMatricula(pkMatricula, CInt(row("PK_Disciplina")))

                ' Para transferencia de turma
                Dim totalFI As Double = 0
                Dim totalFJ As Double = 0

                ' Unlike the subject lines above, additions include recovered absences only when
                ' the class config allows them to count toward limits.
                If _configTurmaSumario.RecuperacaoFaltasContaParaLimites Then
                    Dim _totaisRecuperados As TotalFaltasRecuperadas = estatutoAlunoService.DaTotalFaltasRecuperadasByMatricula(pkMatricula, pkMatrizCurricular, _configTurmaSumario.MinutosTempoLectivo)

                    totalFI = If(calculaPelasHoras, Math.Round(_totaisRecuperados.TotalHorasFI.TotalHours, 2), _totaisRecuperados.TotalFI)
                    totalFJ = If(calculaPelasHoras, Math.Round(_totaisRecuperados.TotalHorasFJ.TotalHours, 2), _totaisRecuperados.TotalFJ)

                End If

                ' Additions have no subject line, offer or limit, so those arguments are 0. The
                ' summed FI and FJ fill the same positions as in the subject-line rows.
                result.Add(New TalroZo.DALDTOs.DTOFaltasAlunoDirectorTurma(row.Try("NomeExtenso"), Situacao, f1, f2, 0, 0, 0, 0, row.Try("PK_Disciplina", 0), 0, 0, 0, totalFI, totalFJ, 0, 0, pkMatrizCurricular, "", 0))
            Next

            Return result
        End Function

        Public Sub GravaNumeroMaximoFaltas(pkOfertaTurno As Integer, carga As Double, user As String, ip As String)
            ' Loads the shift offer only to read its curricular offer key. The limit is stored on
            ' the curricular offer, not on the shift.
            Dim pkOfertaCurricular As Integer = New DALENSINOBASICO.OfertaTurno(pkOfertaTurno).Fk_OfertaCurricular
            GravaNumeroMaximoFaltas_OfertaCurricular(pkOfertaCurricular, carga, user, ip)
        End Sub

        Public Sub GravaNumeroMaximoFaltas_OfertaCurricular(pkOfertaCurricular As Integer, carga As Double, user As String, ip As String)
            Dim logService As New LogService(user, ip)
            Dim ofertaTurno As New DALENSINOBASICO.OfertaCurricular(pkOfertaCurricular)

            ' IsNew indicates the key loaded no record, so the method returns without logging or
            ' saving.
            If ofertaTurno.IsNew Then
                Exit Sub
            End If

            ' The log call is made before MaximoFaltas is assigned, so it receives the record in
            ' its previous state.
            logService.SetLog(Of DALENSINOBASICO.OfertaCurricular)("AFB9DAEF-4E38-4FB5-99A2-5447BC69B38F", ofertaTurno)
            ofertaTurno.MaximoFaltas = carga
            ' Saves with an audit context built from the caller's user and ip.
            ofertaTurno.Save(UtilService.BuildBySubSonic(user, ip, 50))
        End Sub

    End Class
End Namespace
