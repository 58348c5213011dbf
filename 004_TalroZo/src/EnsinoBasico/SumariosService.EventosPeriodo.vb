' Finds timetabled lessons in a date range that lack a proper summary and classifies each one as a
' recorded teacher absence, a summary never written, or a summary written but not signed by the
' scheduled teacher. Timetable rows, summary rows and monitored absences are each loaded once for
' the whole range. Each timetable slot is then matched in memory against the absence and summary
' tables with DataTable.Select filters on shared column aliases. Lookup dictionaries built from
' the timetable rows supply display names only for the slots that get flagged. A separate function
' checks whether a substitution summary, integrated or not, exists for one slot.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Entities
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico.PresencasProfessor

Namespace EnsinoBasico
Partial Public Class SumariosService

    ''' <summary>
    ''' Returns only the slots that end in one of the three missing states; slots with a summary
    ''' signed by their scheduled teacher are left out of the list.
    ''' </summary>
    Function GetEventosEmFalta(ByVal dataInicio As Date, ByVal dataTermo As Date) As List(Of EventoEmFalta)
        Dim servicoUtil = New GLOBAL_.UtilService
        ' Caps the range at the current moment so lessons that have not happened yet are never
        ' reported; with a range ending next Friday and today being Wednesday, all three queries
        ' stop at Wednesday's date.
        Dim dataTermoMinima = {Now, dataTermo}.Min

#Region "QUERIES HORÁRIO"

        ' Keeps only real class lessons: no non-teaching activity, no support group, a positive
        ' class id, and an origin application equal to ENSINO_BASICO, with a null origin read as
        ' 0.
        Dim eventos As DataTable = SQL.Q(BdItem.HorarioIdent, _
                                         InovarDal.DALIDENT.DB.Select().From(Horario.Schema).BuildSqlStatement + _
                                         " WHERE " + servicoUtil.SQLIsBetweenParam(Horario.Columns.Dia, "dataInicio", "dataTermoMinima") + _
                                         " AND ISNULL(" + Horario.Columns.Fk_ActividadeNaoLectiva + ", 0) = 0" & _
                                         " AND ISNULL(" + Horario.Columns.GrupoApoio + ", '') = '' AND ISNULL(" & _
                                         Horario.Columns.Fk_Turma & ", 0) > 0" + _
                                         " AND ISNULL(" + Horario.Columns.AplicacaoOrigem + ", 0) = @app ", _
                                         SQL.Parameter("dataInicio", dataInicio.Date),
                                         SQL.Parameter("dataTermoMinima", dataTermoMinima.Date),
                                         SQL.Parameter("app", AppItem.ENSINO_BASICO)
                                         )
#End Region

#Region "QUERIES SUMÁRIOS"
        ' Aliases each summary column to the names the Select filters below use (TurmaId, Dia,
        ' HoraInicio…), turning nulls into 0 or '' so they compare like the timetable values. The
        ' left join to present teachers yields one row per signing teacher, or a single row with
        ' ProfessorId 0 when nobody signed; the signature check relies on this.
        Dim selSumarios = InovarDal.DALENSINOBASICO.DB _
                            .Select( _
                                "ISNULL(" & _
                                ProfessorSumario.Fk_TurmaColumn.QualifiedName & _
                                ", 0) TurmaId", _
                                "ISNULL(" & _
                                ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & _
                                ", 0) DisciplinaId", _
                                "LEFT(CONVERT(VARCHAR, " & _
                                ProfessorSumario.DataSumarioColumn.QualifiedName & _
                                ", 112), 10) Dia", _
                                "ISNULL(" & _
                                ProfessorSumario.HoraInicioColumn.QualifiedName & _
                                ", '') HoraInicio", _
                                "ISNULL(" & _
                                ProfessorSumario.HoraTermoColumn.QualifiedName & _
                                ", '') HoraTermo", _
                                "ISNULL(" & _
                                ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName & _
                                ", 0) ProfessorId", _
                                "ISNULL(" & _
                                OfertaTurno.NumeroColumn.QualifiedName & _
                                ", 0) Turno", _
                                "ISNULL(" & _
                                MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & _
                                ", 0) GrupoOpcaoId", _
                                "ISNULL(" & _
                                CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.QualifiedName & _
                                ", 0) TipoDisciplinaId") _
                            .From(ProfessorSumario.Schema) _
                            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn) _
                            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                            .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                            .LeftOuterJoin(ProfessorPresenteSumario.Fk_ProfessorSumarioColumn, ProfessorSumario.Pk_ProfessorSumarioColumn)
#End Region

        Dim query As String
        ' Uses the same parameter names and capped range as the timetable query, and drops
        ' summaries with no class, since timetable rows with no class were already excluded.
        query = selSumarios.BuildSqlStatement + _
                                         " WHERE " + servicoUtil.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "dataInicio", "dataTermoMinima") + _
                                         " AND ISNULL(" + _
                        ProfessorSumario.Fk_TurmaColumn.QualifiedName + ", 0) > 0"

        Dim sumarios As DataTable = SQL.Q(BdItem.Ensino, _
                                          query, _
                                          SQL.Parameter("dataInicio", dataInicio.Date), _
                                          SQL.Parameter("dataTermoMinima", dataTermoMinima.Date) _
                                         )

        ' Absences are fetched for the same capped range so all three sources cover identical
        ' days.
        Dim faltas As DataTable = PresencasProfessor.PresencaService.ListarFaltasParaMonitorizacaoSumarios(dataInicio, dataTermoMinima, AppItem.ENSINO_BASICO, 0)

        ' Lookups are keyed on the distinct ids found in the timetable. School years and schools
        ' are derived from the loaded classes, so a class missing from the lookup adds no year or
        ' school.
        Dim disciplinas = UtilService.HashDisciplinas(eventos.Distinct(Horario.Columns.Fk_Disciplina))
        Dim professores = UtilService.DaIdentProfs(eventos.Distinct(Horario.Columns.Fk_Professor))
        Dim turmas = UtilService.HashTurma(eventos.Distinct(Horario.Columns.Fk_Turma))
        Dim anosEscolares = UtilService.HashNomeAnoEscolar(turmas.Select(Function(x) x.Value.Fk_Ano))
        Dim escolas = UtilService.HashEscolaAgrupamento(turmas.Select(Function(x) x.Value.Fk_Escola))

        Dim res As New List(Of EventoEmFalta)

        For Each e As DataRow In eventos.Rows
            ' A missing day falls back to 1 January 1900, which matches no summary or absence and
            ' so ends up reported as not written.
            Dim dia As Date = e.Try(Horario.Columns.Dia, New Date(1900, 1, 1))
            'Tratar campos
            Dim horaInicio As String = e.Try(Horario.Columns.HoraInicio)
            Dim horaTermo As String = e.Try(Horario.Columns.HoraTermo)
            Dim turmaId As Integer = e.Try(Horario.Columns.Fk_Turma, 0)
            Dim disciplinaId As Integer = e.Try(Horario.Columns.Fk_Disciplina, 0)
            Dim grupoOpcaoId As Integer = e.Try(Horario.Columns.Fk_GrupoOpcaoDisciplinar, 0)
            Dim professorId As Integer = e.Try(Horario.Columns.Fk_Professor, 0)
            Dim turno As Integer = e.Try(Horario.Columns.NumeroTurno, 0)
            Dim tipoDisciplinaId As Integer = e.Try(Horario.Columns.Fk_TipoDisciplina, 0)
            ' Rows with a negative teacher id are skipped entirely and never reported.
            If professorId < 0 Then Continue For

            Dim aplicacaoOrigem As Integer = e.Try(Horario.Columns.AplicacaoOrigem, 0)
            If aplicacaoOrigem = AppItem.PROFESSOR Then
                Continue For
            End If

            Dim evento As New EventoEmFalta
            Dim terminar As Boolean = False

            ' An absence must match all nine slot keys, including the teacher. Text values are
            ' placed inside quotes in the filter expression, so an hour string containing a quote
            ' would break the expression.
            Dim linhasFaltaMonitorizada As DataRow() = faltas.Select(String.Join(" AND ", _
                          "Dia = '" & dia.ToSqlDate & "'", _
                          "HoraInicio = '" & horaInicio & "'", _
                          "HoraTermo = '" & horaTermo & "'", _
                          "TurmaId = " & turmaId, _
                          "DisciplinaId = " & disciplinaId, _
                          "GrupoOpcaoId = " & grupoOpcaoId, _
                          "ProfessorId = " & professorId, _
                          "Turno = " & turno, _
                          "TipoDisciplinaId = " & tipoDisciplinaId))

            ' Absence takes priority: a slot with a monitored absence is reported as Falta and the
            ' summary tables are never consulted, even if a summary exists.
            If linhasFaltaMonitorizada.Length > 0 Then
                'Faltou.
                evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.Falta
                terminar = True
            Else
                ' Leaves ProfessorId out of the match, so any summary for the slot counts as
                ' written whoever made it; the teacher is checked only afterwards, as the
                ' signature.
                Dim linhasSumario As DataRow() = sumarios.Select(String.Join(" AND ", _
                      "Dia = '" & dia.ToSqlDate & "'", _
                      "HoraInicio = '" & horaInicio & "'", _
                      "HoraTermo = '" & horaTermo & "'", _
                      "TurmaId = " & turmaId, _
                      "DisciplinaId = " & disciplinaId, _
                      "GrupoOpcaoId = " & grupoOpcaoId, _
                      "Turno = " & turno, _
                      "TipoDisciplinaId = " & tipoDisciplinaId))

                ' No summary row for the slot means the lesson was never summarised.
                If linhasSumario.Length = 0 Then
                    'Não elaborou o sumário.
                    evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoElaborado
                    terminar = True
                End If

                'Sumário
                If Not terminar Then
                    ' Signed means at least one matched row carries the scheduled teacher's id.
                    ' With rows for teachers 12 and 0, a slot scheduled for teacher 12 counts as
                    ' signed and is not reported, while one scheduled for teacher 15 becomes
                    ' NaoAssinado.
                    Dim sumarioAssinado As Boolean = Array.Exists(linhasSumario, Function(l) l.Try("ProfessorId", 0) = professorId)

                    If Not sumarioAssinado Then
                        'Sumário criado mas não assinado.
                        evento.Estado = GLOBAL_.SumariosService.EstadoEventoEmFalta.NaoAssinado
                        terminar = True
                    End If
                End If
            End If

            ' Only flagged slots are filled in. Each lookup falls back to a new empty entity when
            ' the id is missing, so names can come out empty or default instead of raising an
            ' error.
            If terminar Then
                ' When the class is missing, its default Fk_Ano and Fk_Escola drive the year and
                ' school lookups and are also copied into AnoId and EscolaId.
                Dim turma As InovarDal.DALENSINOBASICO.Turma = turmas.Try(turmaId, New InovarDal.DALENSINOBASICO.Turma)
                Dim anoEscolar As InovarDal.DALIDENT.NomeAnoEscolar = anosEscolares.Try(turma.Fk_Ano, New InovarDal.DALIDENT.NomeAnoEscolar)
                Dim escola As InovarDal.DALIDENT.EscolasAgrupamento = escolas.Try(turma.Fk_Escola, New InovarDal.DALIDENT.EscolasAgrupamento)
                Dim disciplina As InovarDal.DALENSINOBASICO.Disciplina = disciplinas.Try(disciplinaId, New InovarDal.DALENSINOBASICO.Disciplina)
                Dim professor As InovarDal.DALIDENT.Professor = professores.Try(professorId, New InovarDal.DALIDENT.Professor)
                evento.Ano = anoEscolar.NomeAbreviadoParaTurma
                evento.AnoId = turma.Fk_Ano
                evento.Dia = dia
                evento.Disciplina = disciplina.NomeExtenso
                evento.DisciplinaId = disciplinaId
                evento.Escola = escola.NomeEscola
                evento.EscolaId = turma.Fk_Escola
                evento.GrupoOpcaoId = grupoOpcaoId
                evento.HoraInicio = horaInicio
                evento.HoraTermo = horaTermo
                evento.Professor = professor.Nome
                evento.ProfessorId = professorId
                evento.TipoDisciplinaId = tipoDisciplinaId
                evento.Turma = turma.Designacao
                evento.TurmaId = turmaId
                evento.Turno = turno
                res.Add(evento)
            End If

        Next
        Return res

    End Function

    ''' <summary>
    ''' Checks two sources in turn and returns True as soon as either has a matching row. Integrated
    ''' summaries are matched on the subject that was substituted, joined through the turno of the
    ''' replaced offer. Non-integrated summaries are matched on their own subject and turno.
    ''' </summary>
    Public Function GetTemSumarioSubstituicao(dia As Date, horaInicio As String, disciplinaId As Integer, turmaId As Integer, turno As Integer) As Boolean
        'Há um sumário que substituiu.
        Using sumariosSubstituicao = SQL.Q(BdItem.Ensino, _
                   InovarDal.DALENSINOBASICO.DB _
                   .Select(ProfessorSumario.Pk_ProfessorSumarioColumn.QualifiedName) _
                   .From(ProfessorSumario.Schema) _
                   .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoDiscSubstituidaColumn).BuildSqlStatement + _
                    " WHERE " & ProfessorSumario.DataSumarioColumn.QualifiedName & " = @dia " & _
                   " AND " & ProfessorSumario.HoraInicioColumn.QualifiedName & " = @horaInicio " & _
                   " AND " & ProfessorSumario.Fk_DisciplinaQueFoiSubstituidaColumn.QualifiedName & " = @disciplinaId " & _
                   " AND " & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " = @turmaId " & _
                   " AND " & OfertaTurno.NumeroColumn.QualifiedName & " = @turno ", _
                   SQL.Parameter("dia", dia.Date), _
                   SQL.Parameter("horaInicio", horaInicio), _
                   SQL.Parameter("disciplinaId", disciplinaId), _
                   SQL.Parameter("turmaId", turmaId), _
                   SQL.Parameter("turno", turno))
            ' Returning here skips the second query. Using disposes the first table before the
            ' second query runs.
            If sumariosSubstituicao.Rows.Count > 0 Then
                Return True
            End If
        End Using
        'Há um sumário não integrado que substitui.
        Using sumariosSubstituicao = SQL.Q(BdItem.Ensino, _
                    InovarDal.DALENSINOBASICO.DB _
                    .Select(SumariosNaoIntegrado.Pk_SumarioNaoIntegradoColumn.QualifiedName) _
                    .From(SumariosNaoIntegrado.Schema) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, SumariosNaoIntegrado.Fk_OfertaTurnoDoSumarioColumn).BuildSqlStatement + _
                    " WHERE " & SumariosNaoIntegrado.DataSumarioColumn.QualifiedName & " = @dia " & _
                    " AND " & SumariosNaoIntegrado.HoraInicioColumn.QualifiedName & " = @horaInicio " & _
                    " AND " & SumariosNaoIntegrado.Fk_DisciplinaDoSumarioColumn.QualifiedName & " = @disciplinaId " & _
                    " AND " & SumariosNaoIntegrado.Fk_TurmaColumn.QualifiedName & " = @turmaId " & _
                    " AND " & OfertaTurno.NumeroColumn.QualifiedName & " = @turno ", _
                    SQL.Parameter("dia", dia.Date), _
                    SQL.Parameter("horaInicio", horaInicio), _
                    SQL.Parameter("disciplinaId", disciplinaId), _
                    SQL.Parameter("turmaId", turmaId), _
                    SQL.Parameter("turno", turno))
            ' Reaching this point means no integrated summary matched, so the answer rests only on
            ' the non-integrated table.
            Return sumariosSubstituicao.Rows.Count > 0
        End Using
    End Function

End Class
End Namespace
