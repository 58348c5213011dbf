' Builds the list of lessons for a date range by merging timetable rows with written lesson
' summaries, for the regular sub-system and for the professional sub-system. GetAulas calls
' GetAulasRegular and GetAulasProfissional. Each one loads timetable rows, id-to-name dictionaries
' and summaries into a DadosAulas, sets its TemFalta, SemDistribuicao and IdMatriz callbacks, and
' then hands it to Montar. Montar joins rows and summaries on the text key from Chave and decides
' each teacher's state, so the callbacks must be assigned before Montar runs. GetAulas then
' overlays staff absences through MarcarFaltasDoPessoal, and EventosEmFalta turns the lessons into
' an ordered list of teacher events that are still pending.
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_.Aulas
Imports TalroZo.GLOBAL_.MonitorizacaoSumarios
Imports TalroZo.EnsinoBasico
Imports InovarDal
Imports DALProf = BriteRix.DAL
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Functional

Namespace GLOBAL_.Aulas
Public Class AulasService

    ''' <summary>
    ''' Adds lessons from each sub-system that SubSistema reports as present, always with professor
    ''' id 0, so neither query filters by teacher. nifEscola is used only when loading staff
    ''' absences. If both sub-systems are absent, the result is an empty list and no absence query
    ''' runs.
    ''' </summary>
    Public Shared Function GetAulas(
                                  inicio As Date,
                                  fim As Date,
                                  anoLetivo As Integer,
                                  Optional sumariosAntesDe As Date? = Nothing,
                                  Optional nifEscola As String = Nothing
                                  ) As List(Of Aula)
        Dim aulas As New List(Of Aula)

        If SubSistema.TemRegular Then
            aulas.AddRange(GetAulasRegular(inicio, fim, anoLetivo, 0, sumariosAntesDe))
        End If

        If SubSistema.TemProfissional(False) Then
            aulas.AddRange(GetAulasProfissional(inicio, fim, anoLetivo, 0, sumariosAntesDe))
        End If

        ' Staff absences are loaded only when at least one lesson has a teacher, since
        ' MarcarFaltasDoPessoal only changes teacher entries. A failed load is logged and the
        ' lessons are returned without staff absence marks.
        If aulas.Any(Function(a) a.Docentes.Any) Then
            MarcarFaltasDoPessoal(aulas, FaltasDoPessoal(Function() FaltasDocentes.NoIntervalo(inicio, fim, nifEscola),
                                                         Sub(ex)
                                                             ' The full exception text is logged under
                                                             ' "ErroFaltasPessoal". FaltasDoPessoal then returns
                                                             ' Nothing, which MarcarFaltasDoPessoal ignores.
                                                             Call New LogService("Aulas", "").SetLog("ErroFaltasPessoal", ex.ToString(), Nothing, "")
                                                         End Sub))
        End If

        Return aulas
    End Function

    ''' <summary>
    ''' Checks each teacher of each lesson against the loaded absences. The lesson's HoraInicio and
    ''' HoraTermo are turned into an interval by Intervalo.Ler, and both ends are added to the
    ''' lesson's date to give absolute start and end times. Lessons whose times give no interval are
    ''' skipped, so their teachers keep the state Montar gave them. A Nothing faltas argument leaves
    ''' every lesson untouched.
    ''' </summary>
    Friend Shared Sub MarcarFaltasDoPessoal(aulas As IEnumerable(Of Aula), faltas As FaltasDocentes)
        If faltas IsNot Nothing Then
            For Each aula As Aula In aulas
                Dim periodo = Intervalo.Ler(aula.HoraInicio, aula.HoraTermo)
                If periodo.HasValue Then
                    For Each docente As AulaDocente In aula.Docentes
                        Dim d = docente
                        ' FaltaPessoal is overwritten on every pass, even when DaAula finds
                        ' nothing. Estado is only ever raised to Falta here and never reset, so a
                        ' Falta set by Montar survives.
                        d.FaltaPessoal = faltas.DaAula(New GLOBAL_.AulaDocente With {.Nif = docente.ProfessorNIF,
                                                                                   .Inicio = aula.Dia.Date.Add(periodo.Value.Inicio),
                                                                                   .Termo = aula.Dia.Date.Add(periodo.Value.Fim)
                                                                                   })
                        If docente.FaltaPessoal IsNot Nothing Then
                            docente.Estado = SumariosService.EstadoEventoEmFalta.Falta
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs the absence loader and turns any exception into a call to registar plus a Nothing
    ''' result. This keeps a failing absence source from stopping lesson loading. The caller has to
    ''' handle Nothing, which MarcarFaltasDoPessoal does.
    ''' </summary>
    Friend Shared Function FaltasDoPessoal(
                                          carga As Func(Of FaltasDocentes),
                                          registar As Action(Of Exception)
                                          ) As FaltasDocentes
        Try
            Return carga.Invoke()
        Catch ex As Exception
            registar.Invoke(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds one event per teacher entry whose state is not Elaborado (that is, Falta,
    ''' NaoElaborado or NaoAssinado), taken only from lessons with NoHorario set. Lessons that
    ''' Montar created only from summaries have NoHorario False and no teachers, so they never
    ''' produce events.
    ''' </summary>
    Public Shared Function EventosEmFalta(aulas As IEnumerable(Of Aula)) _
    As List(Of SumariosService.EventoEmFalta)

        ' The first ordering puts Galmelio lessons after the others (key 1 against 0) and then
        ' orders by each teacher's timetable position. ModalidadeEnsino is Profissional only for
        ' the professional app; every other app counts as Regular.
        Dim aulasFaltantes = (From a In aulas Where a.NoHorario
                              From d In a.Docentes Where d.Estado <> SumariosService.EstadoEventoEmFalta.Elaborado
                              Select New With {.Aula = a, .Docente = d}).
                              OrderBy(Function(x) If(x.Aula.App = SubSistema.Galmelio.App, 1, 0)).
                              ThenBy(Function(x) x.Docente.Ordem).
                              Select(Function(x) New SumariosService.EventoEmFalta With {
                                        .AnoId = x.Aula.AnoId,
                                        .Ano = x.Aula.Ano,
                                        .TurmaId = x.Aula.TurmaId,
                                        .Turma = x.Aula.Turma,
                                        .EscolaId = x.Aula.EscolaId,
                                        .Escola = x.Aula.Escola,
                                        .CodigoEscolaMISI = x.Aula.CodigoEscolaMISI,
                                        .DisciplinaId = x.Aula.DisciplinaId,
                                        .GrupoOpcaoId = x.Aula.GrupoOpcaoId,
                                        .TipoDisciplinaId = x.Aula.TipoDisciplinaId,
                                        .MatrizCurricularId = x.Docente.MatrizCurricularId,
                                        .Disciplina = x.Aula.Disciplina,
                                        .Dia = x.Aula.Dia,
                                        .HoraInicio = x.Aula.HoraInicio,
                                        .HoraTermo = x.Aula.HoraTermo,
                                        .ProfessorId = x.Docente.ProfessorId,
                                        .Professor = x.Docente.Professor,
                                        .ProfessorNIF = x.Docente.ProfessorNIF,
                                        .Turno = x.Aula.Turno,
                                        .Estado = x.Docente.Estado,
                                        .ModalidadeEnsino = If(x.Aula.App = SubSistema.Profissional.App, ModalidadeDeEnsino.Profissional, ModalidadeDeEnsino.Regular)}).ToList
        ' Regular events are sorted again by day, DataInicio and discipline. Because LINQ OrderBy
        ' is stable, ties keep the earlier Ordem order. Professional events are appended after all
        ' regular ones, still in timetable order.
        Return aulasFaltantes.Where(Function(e) e.ModalidadeEnsino = ModalidadeDeEnsino.Regular).
                              OrderBy(Function(e) e.Dia).
                              ThenBy(Function(e) e.DataInicio).
                              ThenBy(Function(e) e.Disciplina).
                              Concat(aulasFaltantes.Where(Function(e) e.ModalidadeEnsino = ModalidadeDeEnsino.Profissional)).
                              ToList
    End Function

#Region "Implementação"

    Private Const SqlSumariosRegular As String =
        "select s.Pk_ProfessorSumario Id, isnull(s.Fk_Turma, 0) ChaveTurmaId, isnull(s.Fk_Disciplina, 0) ChaveDisciplinaId, " &
        "s.DataSumario, s.HoraInicio, s.HoraTermo, ot.Numero Turno, isnull(mc.Fk_GrupoOpcaoDisciplinar, 0) GrupoOpcaoId, " &
        "isnull(ct.Fk_TipoDisciplina, 0) TipoDisciplinaId, cTipo.Designacao TipoDisciplinaSecundario, s.FK_Professor ProfessorId, " &
        "t.Fk_Escola EscolaId, mc.PK_MatrizCurricular MatrizCurricularId, t.PK_Turma TurmaId, t.Fk_Ano AnoId, mc.Fk_Disciplina DisciplinaId, " &
        "s.DescricaoSumario Descricao, isnull(s.SemNumeracao, 0) SemNumeracao, " &
        "isnull(s.NumeracaoCanceladaPelaGestao, 0) NumeracaoCanceladaPelaGestao, " &
        "isnull(s.FK_ProfessorQueFoiSubstituido, 0) ProfessorQueFoiSubstituidoId, " &
        "isnull(s.FK_OfertaTurnoDiscSubstituida, 0) OfertaTurnoDiscSubstituidaId, s.FK_OfertaTurno OfertaTurnoId, " &
        "isnull(s.CreatedOn, s.DataGravacao) DataEscrita, " &
        "case when t.AnoLectivo = @AnoLetivo then 1 else 0 end Exportavel " &
        "from P_ProfessorSumario s " &
        "join M_OfertaTurno ot on s.FK_OfertaTurno = ot.PK_OfertaTurno " &
        "join M_OfertaCurricular oc on ot.FK_OfertaCurricular = oc.PK_OfertaCurricular " &
        "join M_Turma t on oc.FK_Turma = t.PK_Turma " &
        "join C_MatrizCurricular mc on oc.FK_MatrizCurricular = mc.PK_MatrizCurricular " &
        "left join C_CorrespondenciaTipoDisciplinasSecundario ct on ct.Fk_MatrizCurricular = mc.PK_MatrizCurricular " &
        "left join C_TipoDisciplinaSecundario cTipo on cTipo.Pk_TipoDisciplina = ct.Fk_TipoDisciplina " &
        "where s.DataSumario between @Inicio and @Fim"

    ''' <summary>
    ''' Returns one row per teacher recorded as present on a summary, only for summaries that have a
    ''' class. GetAulasRegular groups these rows by summary id.
    ''' </summary>
    Private Const SqlAssinaturasRegular As String =
        "select ps.Fk_ProfessorSumario Id, ps.Fk_Professor ProfessorId from P_ProfessorPresenteSumario ps " &
        "join P_ProfessorSumario s on ps.Fk_ProfessorSumario = s.Pk_ProfessorSumario " &
        "where s.DataSumario between @Inicio and @Fim and isnull(s.Fk_Turma, 0) > 0"

    Private Const SqlSumariosProfissional As String =
        "select s.Pk_ProfessorSumario Id, isnull(s.Fk_Turma, 0) ChaveTurmaId, isnull(s.Fk_Disciplina, 0) ChaveDisciplinaId, " &
        "s.DataSumario, isnull(s.HoraInicio, '') HoraInicio, isnull(s.HoraFim, '') HoraTermo, isnull(ot.Numero, 0) Turno, " &
        "isnull(mc.Fk_GrupoOpcaoDisciplinar, 0) GrupoOpcaoId, 0 TipoDisciplinaId, null TipoDisciplinaSecundario, " &
        "isnull(s.FK_Professor, 0) ProfessorId, t.FK_EscolaAgrupamento EscolaId, mc.PK_MatrizCurricular MatrizCurricularId, " &
        "t.PK_Turma TurmaId, t.Fk_Ano AnoId, mc.Fk_Disciplina DisciplinaId, s.DescricaoSumario Descricao, " &
        "isnull(s.SumarioNaoNumerado, 0) SemNumeracao, 0 NumeracaoCanceladaPelaGestao, " &
        "0 ProfessorQueFoiSubstituidoId, 0 OfertaTurnoDiscSubstituidaId, s.FK_OfertaTurno OfertaTurnoId, " &
        "isnull(s.CreatedOn, s.DataGravacao) DataEscrita, " &
        "case when t.AnoLectivo = @AnoLetivo and exists (select 1 from M_DistribuicaoModulo dm " &
        "join C_ModuloCurricular mo on dm.FK_ModuloCurricular = mo.PK_ModuloCurricular " &
        "where dm.PK_DistribuicaoModulo = s.FK_DistribuicaoModulo) then 1 else 0 end Exportavel " &
        "from P_ProfessorSumario s " &
        "join M_OfertaTurno ot on s.FK_OfertaTurno = ot.PK_OfertaTurno " &
        "join M_OfertaCurricular oc on ot.FK_OfertaCurricular = oc.PK_OfertaCurricular " &
        "join M_Turma t on oc.FK_Turma = t.PK_Turma " &
        "join C_DistribuicaoCurricular dc on oc.FK_DistribuicaoCurricular = dc.PK_DistribuicaoCurricular " &
        "join C_MatrizCurricular mc on dc.FK_MatrizCurricular = mc.PK_MatrizCurricular " &
        "where s.DataSumario between @Inicio and @Fim"

    ''' <summary>
    ''' Picks up professional summaries that have a class but FK_OfertaTurno 0, matching them to the
    ''' curricular matrix through their discipline and class. Turno, EscolaId and AnoId are fixed at
    ''' 0, Descricao and DataEscrita are null, and Exportavel is always 0. In Chave these rows can
    ''' therefore only meet timetable rows with shift 0.
    ''' </summary>
    Private Const SqlSumariosTTProfissional As String =
        "select s.Pk_ProfessorSumario Id, isnull(s.Fk_Turma, 0) ChaveTurmaId, isnull(s.Fk_Disciplina, 0) ChaveDisciplinaId, " &
        "s.DataSumario, isnull(s.HoraInicio, '') HoraInicio, isnull(s.HoraFim, '') HoraTermo, 0 Turno, " &
        "isnull(mc.Fk_GrupoOpcaoDisciplinar, 0) GrupoOpcaoId, 0 TipoDisciplinaId, null TipoDisciplinaSecundario, " &
        "isnull(s.FK_Professor, 0) ProfessorId, 0 EscolaId, mc.PK_MatrizCurricular MatrizCurricularId, " &
        "isnull(s.Fk_Turma, 0) TurmaId, 0 AnoId, mc.Fk_Disciplina DisciplinaId, null Descricao, " &
        "0 SemNumeracao, 0 NumeracaoCanceladaPelaGestao, " &
        "0 ProfessorQueFoiSubstituidoId, 0 OfertaTurnoDiscSubstituidaId, 0 OfertaTurnoId, " &
        "null DataEscrita, 0 Exportavel " &
        "from P_ProfessorSumario s " &
        "join C_MatrizCurricular mc on mc.Fk_Disciplina = s.Fk_Disciplina " &
        "join C_DistribuicaoCurricular dc on dc.FK_MatrizCurricular = mc.PK_MatrizCurricular " &
        "join M_OfertaCurricular oc on oc.FK_DistribuicaoCurricular = dc.PK_DistribuicaoCurricular and oc.FK_Turma = s.Fk_Turma " &
        "where s.DataSumario between @Inicio and @Fim and isnull(s.Fk_Turma, 0) > 0 and s.FK_OfertaTurno = 0"

    ''' <summary>
    ''' The {0} placeholder receives a comma-separated list of class ids. Because the where clause
    ''' tests pt.Activo = 1, only shifts that have an active teacher assignment are returned: one
    ''' row per teacher per shift.
    ''' </summary>
    Private Const SqlTodosTurnosProfissional As String =
        "select oc.FK_Turma TurmaId, mc.Fk_Disciplina DisciplinaId, pt.FK_Professor ProfessorId, ot.Numero Turno " &
        "from M_OfertaTurno ot " &
        "join M_OfertaCurricular oc on ot.FK_OfertaCurricular = oc.PK_OfertaCurricular " &
        "join C_DistribuicaoCurricular dc on oc.FK_DistribuicaoCurricular = dc.PK_DistribuicaoCurricular " &
        "join C_MatrizCurricular mc on dc.FK_MatrizCurricular = mc.PK_MatrizCurricular " &
        "left join M_ProfessorTurno pt on pt.FK_OfertaTurno = ot.PK_OfertaTurno " &
        "where pt.Activo = 1 and oc.FK_Turma in ({0})"

    Private Const SqlOfertasDoAnoLetivo As String =
        "select ot2.PK_OfertaTurno from M_OfertaTurno ot2 " &
        "join M_OfertaCurricular oc2 on ot2.FK_OfertaCurricular = oc2.PK_OfertaCurricular " &
        "join M_Turma t2 on oc2.FK_Turma = t2.PK_Turma " &
        "where t2.AnoLectivo = @AnoLetivo"

    ''' <summary>
    ''' Loads Galmelio timetable rows and names, summaries and signatures, and sets up absence and
    ''' distribution lookups, then builds the lessons with Montar. An idProfessor above 0 narrows
    ''' the timetable and signature queries to that teacher's classes.
    ''' </summary>
    Friend Shared Function GetAulasRegular(inicio As Date, fim As Date, anoLetivo As Integer, Optional idProfessor As Integer = 0, Optional sumariosAntesDe As Date? = Nothing) As List(Of Aula)
        With New UtilService

            ' Keeps timetable rows in the range that are not non-teaching activities and not
            ' support groups, that have a class, and that come from the Galmelio app. The teacher
            ' condition is added only for idProfessor above 0, but its parameter is always passed.
            Dim dtHorarios = SQL.Q(BdItem.GalmelioIdent,
                                   DALIDENT.DB.Select(DALIDENT.Horario.Columns.Dia, DALIDENT.Horario.Columns.HoraInicio,
                                                      DALIDENT.Horario.Columns.HoraTermo, DALIDENT.Horario.Columns.Fk_Turma,
                                                      DALIDENT.Horario.Columns.Fk_Disciplina,
                                                      DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar,
                                                      DALIDENT.Horario.Columns.Fk_Professor,
                                                      DALIDENT.Horario.Columns.NumeroTurno,
                                                      DALIDENT.Horario.Columns.Fk_TipoDisciplina,
                                                      DALIDENT.Horario.Columns.AplicacaoOrigem).From(DALIDENT.Horario.Schema).BuildSqlStatement +
                                   " WHERE " & .SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermoMinima") &
                                   " AND ISNULL(" & DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva & ", 0) = 0 AND ISNULL(" & DALIDENT.Horario.Columns.GrupoApoio & ", '') = '' AND ISNULL(" & DALIDENT.Horario.Columns.Fk_Turma & ", 0) > 0 AND ISNULL(" & DALIDENT.Horario.Columns.AplicacaoOrigem & ", 0) = @app " +
                                   If(idProfessor > 0, " AND " & DALIDENT.Horario.Columns.Fk_Professor & " = @idProfessorOpcional ", ""),
                                   Parameter("dataInicio", inicio),
                                   Parameter("dataTermoMinima", fim),
                                   Parameter("app", CInt(SubSistema.Galmelio.App)),
                                   Parameter("idProfessorOpcional", idProfessor))

            Dim dados As New DadosAulas With {.App = SubSistema.Galmelio.App, .AnoLetivo = anoLetivo, .Inicio = inicio, .Fim = fim}

            ' Missing columns fall back to 0, and a missing day falls back to a fixed early date.
            ' A row with that date is later dropped by Montar's range check.
            For Each heq As DataRow In dtHorarios.Rows
                dados.Horario.Add(New LinhaHorario With {
                                  .App = heq.Try(DALIDENT.Horario.Columns.AplicacaoOrigem, 0),
                                  .Dia = heq.Try(Of Date)(DALIDENT.Horario.Columns.Dia, New Date(1900, 1, 1)),
                                  .HoraInicio = heq.Try(DALIDENT.Horario.Columns.HoraInicio),
                                  .HoraTermo = heq.Try(DALIDENT.Horario.Columns.HoraTermo),
                                  .TurmaId = heq.Try(DALIDENT.Horario.Columns.Fk_Turma, 0),
                                  .DisciplinaId = heq.Try(DALIDENT.Horario.Columns.Fk_Disciplina, 0),
                                  .GrupoOpcaoId = heq.Try(DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                                  .ProfessorId = heq.Try(DALIDENT.Horario.Columns.Fk_Professor, 0),
                                  .Turno = heq.Try(DALIDENT.Horario.Columns.NumeroTurno, 0),
                                  .TipoDisciplinaId = heq.Try(DALIDENT.Horario.Columns.Fk_TipoDisciplina, 0)
                              })
            Next

            ' Classes are loaded once and reused as the source of year ids and school ids, so
            ' those lookups only cover classes present in the timetable.
            Dim turmas = UtilService.HashTurma(dados.Horario.Select(Function(x) x.TurmaId).Distinct)
            For Each t In turmas
                dados.Turmas(t.Key) = New TurmaAula With {.AnoLectivo = t.Value.AnoLectivo, .AnoId = t.Value.Fk_Ano, .EscolaId = t.Value.Fk_Escola, .Designacao = t.Value.Designacao}
            Next

            For Each n In UtilService.HashNomeAnoEscolar(turmas.Select(Function(x) x.Value.Fk_Ano))
                dados.Anos(n.Key) = n.Value.NomeAbreviadoParaTurma
            Next

            For Each e In UtilService.HashEscolaAgrupamento(turmas.Select(Function(x) x.Value.Fk_Escola))
                dados.Escolas(e.Key) = New EscolaAula With {.Nome = e.Value.NomeEscola, .CodigoMISI = e.Value.CodigoEscolaMISI}
            Next

            For Each d In UtilService.HashDisciplinas(dados.Horario.Select(Function(x) x.DisciplinaId).Distinct)
                dados.Disciplinas(d.Key) = d.Value.NomeExtenso
            Next

            For Each p In UtilService.DaIdentProfs(dados.Horario.Select(Function(x) x.ProfessorId).Distinct)
                dados.Professores(p.Key) = New ProfessorAula With {.Nome = p.Value.Nome, .Nif = p.Value.NumeroContribuinte}
            Next

            ' Summaries may stop earlier than the timetable range when sumariosAntesDe is given;
            ' timetable rows still use the full range.
            Dim limiteSumarios = FimDosSumarios(fim, sumariosAntesDe)

            ' The year clause is included here, so without a teacher filter, summaries from offers
            ' of this school year are read even for classes missing from the timetable.
            dados.Sumarios = LerSumarios(
                BdItem.GalmelioEnsinoBasico,
                SqlSumariosRegular,
                SubSistema.Galmelio.App,
                anoLetivo, inicio, limiteSumarios,
                FiltroDosSumarios(dados, idProfessor, True))

            ' Maps each summary id to the ids of the teachers who signed it. Without a teacher
            ' filter no class restriction is appended, so every summary with a class in the range
            ' is read.
            Dim asssinaturas As New Dictionary(Of Integer, List(Of Integer))
            For Each a As DataRow In SQL.Q(BdItem.GalmelioEnsinoBasico,
                                ComFiltro(SqlAssinaturasRegular,
                                          If(idProfessor > 0,
                                             FiltroDosSumarios(dados, idProfessor, False),
                                             "")),
                                Parameter("Inicio", inicio.Date),
                                Parameter("Fim", limiteSumarios.Date)).Rows

                ' Rows with a null Id group under summary 0.
                Dim idSumario = a.Try("Id", 0)
                If Not asssinaturas.ContainsKey(idSumario) Then
                    asssinaturas(idSumario) = New List(Of Integer)
                End If
                asssinaturas(idSumario).Add(a.Try("ProfessorId", 0))
            Next

            For Each sumario In dados.Sumarios
                ' Rows of the same summary Id share one list. Summaries without signature rows
                ' keep their default Assinaturas, on which Montar calls Contains for Galmelio
                ' lessons.
                If asssinaturas.ContainsKey(sumario.Id) Then
                    sumario.Assinaturas = asssinaturas(sumario.Id)
                End If
            Next

            ' Built for the school year and the optional teacher. SemDistribuicao and IdMatriz in
            ' the callbacks below depend on it.
            Dim lukDistribuicao = New LookupDistribuicaoRegular(
                                    anoLetivo,
                                    idProfessor)

            ' Absences for the requested range and the Galmelio app. The last argument is 0 here
            ' as in the professional call.
            Dim lukFaltas = New LookupFaltasProfessor(inicio, fim, SubSistema.Galmelio.App, 0)

            ' Montar calls this for each timetable row; a True result starts that teacher in the
            ' Falta state.
            dados.TemFalta = Function(l) lukFaltas.TemFalta(l.ProfessorId, l.Dia, l.HoraInicio, l.HoraTermo, l.TurmaId, l.DisciplinaId, l.GrupoOpcaoId, l.TipoDisciplinaId, l.Turno)
            ' True (no matching distribution) makes Montar add " (*)" after the teacher's name.
            dados.SemDistribuicao = Function(l) Not lukDistribuicao.TemDistribuicao(l.ProfessorId, l.Dia, l.TurmaId, l.DisciplinaId, l.GrupoOpcaoId, l.TipoDisciplinaId, l.Turno)
            ' Regular timetable rows never set MatrizCurricularId, so Montar always falls back to
            ' this lookup for them.
            dados.IdMatriz = Function(l) lukDistribuicao.GetIdMatriz(l.TurmaId, l.DisciplinaId, l.GrupoOpcaoId, l.TipoDisciplinaId)

            Return Montar(dados)
        End With
    End Function

    ''' <summary>
    ''' Professional counterpart of GetAulasRegular. It first loads teacher shift distributions for
    ''' the school year, with start and end dates. Montar uses them through
    ''' SemDistribuicaoProfissional to mark teachers working outside an active distribution.
    ''' </summary>
    Friend Shared Function GetAulasProfissional(inicio As Date, fim As Date, anoLetivo As Integer, Optional idProfessor As Integer = 0, Optional sumariosAntesDe As Date? = Nothing) As List(Of Aula)
        With New UtilService
            ' The DISTINCT prefix on the first column makes the whole select distinct.
            ' Fk_TipoDisciplina is the constant 0, matching the professional timetable and summary
            ' queries.
            Dim distribuicaoQuery = DALProf.DB.Select("DISTINCT " & DALProf.ProfessorTurno.Columns.Fk_Professor,
                                                      DALProf.Turma.Columns.Pk_Turma,
                                                      DALProf.MatrizCurricular.Columns.Fk_Disciplina,
                                                      "ISNULL(" & DALProf.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) AS Fk_GrupoOpcaoDisciplinar",
                                                      "0 AS Fk_TipoDisciplina",
                                                      DALProf.ProfessorTurno.Columns.Inicio,
                                                      DALProf.ProfessorTurno.Columns.Fim,
                                                      DALProf.OfertaTurno.Columns.Numero).From(DALProf.DistribuicaoCurricular.Schema).
                                                      InnerJoin(DALProf.MatrizCurricular.Pk_MatrizCurricularColumn, DALProf.DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                                      InnerJoin(DALProf.OfertaCurricular.Fk_DistribuicaoCurricularColumn, DALProf.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn).
                                                      InnerJoin(DALProf.OfertaTurno.Fk_OfertaCurricularColumn, DALProf.OfertaCurricular.Pk_OfertaCurricularColumn).
                                                      InnerJoin(DALProf.ProfessorTurno.Fk_OfertaTurnoColumn, DALProf.OfertaTurno.Pk_OfertaTurnoColumn).
                                                      InnerJoin(DALProf.Turma.Pk_TurmaColumn, DALProf.OfertaCurricular.Fk_TurmaColumn).
                                                      Where(DALProf.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo)
            ' The teacher filter is added only for a positive id, as in the timetable query below.
            If idProfessor > 0 Then
                distribuicaoQuery.And(DALProf.ProfessorTurno.Columns.Fk_Professor).IsEqualTo(idProfessor)
            End If

            Dim distribuicoes As New List(Of DistribuicaoProfissional)
            For Each dr As DataRow In distribuicaoQuery.ExecuteDataSet().Tables(0).Rows
                distribuicoes.Add(New DistribuicaoProfissional With {
                                  .ProfessorId = dr.Try(DALProf.ProfessorTurno.Columns.Fk_Professor, 0),
                                  .TurmaId = dr.Try(DALProf.Turma.Columns.Pk_Turma, 0),
                                  .DisciplinaId = dr.Try(DALProf.MatrizCurricular.Columns.Fk_Disciplina, 0),
                                  .GrupoOpcaoId = dr.Try(DALProf.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                                  .Turno = dr.Try(DALProf.OfertaTurno.Columns.Numero, 0),
                                  .Inicio = dr.Try(Of Date)(DALProf.ProfessorTurno.Columns.Inicio, New Date(1900, 1, 1)),
                                  .Fim = dr.Try(Of Date)(DALProf.ProfessorTurno.Columns.Fim, New Date(1900, 1, 1))
                              })
            Next

            ' The key leaves out the shift, so all of a teacher's shifts in one class, group and
            ' discipline share one entry. SemDistribuicaoProfissional filters by shift afterwards.
            Dim distribuicao = distribuicoes.ToLookup(Function(x) ChaveDistribuicaoProfissional(x.ProfessorId, x.TurmaId, x.GrupoOpcaoId, x.DisciplinaId))

            ' Reads dated timetable entries with their teachers. The shift join is outer, so
            ' entries without a shift get Numero 0. TipoDisciplinaId is always 0.
            Dim dtInfoHorario = SQL.Q(BdItem.GalmelioProfissional,
                                      DALProf.DB.Select(DALProf.HorarioData.Pk_HorarioDatasColumn.QualifiedName,
                                                        DALProf.HorarioData.DataColumn.QualifiedName,
                                                        DALProf.HorarioData.HoraInicioColumn.QualifiedName,
                                                        DALProf.HorarioData.HoraTermoColumn.QualifiedName,
                                                        "ISNULL(" & DALProf.OfertaTurno.NumeroColumn.QualifiedName & ", 0) " & DALProf.OfertaTurno.Columns.Numero,
                                                        DALProf.HorarioProfessore.Fk_ProfessorColumn.QualifiedName,
                                                        DALProf.OfertaCurricular.Fk_TurmaColumn.QualifiedName,
                                                        DALProf.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName,
                                                        DALProf.MatrizCurricular.Columns.Pk_MatrizCurricular,
                                                        "ISNULL(" & DALProf.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & ", 0) " & DALProf.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                                        "0 TipoDisciplinaId",
                                                        DALProf.HorarioData.Columns.Fk_OfertaCurricular).From(DALProf.HorarioData.Schema).
                                                        InnerJoin(DALProf.HorarioProfessore.Fk_HorarioDatasColumn, DALProf.HorarioData.Pk_HorarioDatasColumn).
                                                        InnerJoin(DALProf.OfertaCurricular.Pk_OfertaCurricularColumn, DALProf.HorarioData.Fk_OfertaCurricularColumn).
                                                        InnerJoin(DALProf.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DALProf.OfertaCurricular.Fk_DistribuicaoCurricularColumn).
                                                        InnerJoin(DALProf.MatrizCurricular.Pk_MatrizCurricularColumn, DALProf.DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                                        LeftOuterJoin(DALProf.OfertaTurno.Pk_OfertaTurnoColumn, DALProf.HorarioData.Fk_OfertaTurnoColumn).BuildSqlStatement +
                                      " WHERE " & .SQLIsBetweenParam(DALProf.HorarioData.DataColumn.QualifiedName, "@dataInicio", "@dataTermoMinima") & " AND ISNULL(" & DALProf.OfertaCurricular.Fk_TurmaColumn.QualifiedName & ", 0) > 0" +
                                      If(idProfessor > 0, " AND " & DALProf.HorarioProfessore.Fk_ProfessorColumn.QualifiedName & " = @idProfessorOpcional ", ""),
                                      Parameter("dataInicio", inicio),
                                      Parameter("dataTermoMinima", fim),
                                      Parameter("idProfessorOpcional", idProfessor))


            Dim dados As New DadosAulas With {.App = SubSistema.Profissional.App, .AnoLetivo = anoLetivo, .Inicio = inicio, .Fim = fim}

            ' App is fixed to the professional app. MatrizCurricularId is read from the row, so
            ' Montar does not use the IdMatriz fallback when it is positive.
            For Each heq As DataRow In dtInfoHorario.Rows
                dados.Horario.Add(New LinhaHorario With {
                                  .App = SubSistema.Profissional.App,
                                  .Dia = heq.Try(Of Date)(DALProf.HorarioData.Columns.Data, New Date(1900, 1, 1)),
                                  .HoraInicio = heq.Try(DALProf.HorarioData.Columns.HoraInicio),
                                  .HoraTermo = heq.Try(DALProf.HorarioData.Columns.HoraTermo),
                                  .TurmaId = heq.Try(DALProf.OfertaCurricular.Columns.Fk_Turma, 0),
                                  .DisciplinaId = heq.Try(DALProf.MatrizCurricular.Columns.Fk_Disciplina, 0),
                                  .GrupoOpcaoId = heq.Try(DALProf.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0),
                                  .MatrizCurricularId = heq.Try(DALProf.MatrizCurricular.Columns.Pk_MatrizCurricular, 0),
                                  .ProfessorId = heq.Try(DALProf.HorarioProfessore.Columns.Fk_Professor, 0),
                                  .Turno = heq.Try(DALProf.OfertaTurno.Columns.Numero, 0)
                              })
            Next

            ' Professional classes take their school from Fk_EscolaAgrupamento rather than
            ' Fk_Escola.
            Dim turmas = UtilService.HashTurmaProfissional(dados.Horario.Select(Function(x) x.TurmaId).Distinct)
            For Each t In turmas
                dados.Turmas(t.Key) = New TurmaAula With {.AnoLectivo = t.Value.AnoLectivo, .AnoId = t.Value.Fk_Ano, .EscolaId = t.Value.Fk_EscolaAgrupamento, .Designacao = t.Value.Designacao}
            Next

            For Each n In UtilService.HashNomeAnoEscolar(turmas.Select(Function(x) x.Value.Fk_Ano))
                dados.Anos(n.Key) = n.Value.NomeAbreviadoParaTurma
            Next

            For Each e In UtilService.HashEscolaAgrupamento(turmas.Select(Function(x) x.Value.Fk_EscolaAgrupamento))
                dados.Escolas(e.Key) = New EscolaAula With {.Nome = e.Value.NomeEscola, .CodigoMISI = e.Value.CodigoEscolaMISI}
            Next

            For Each d In UtilService.HashDisciplinasProfissional(dados.Horario.Select(Function(x) x.DisciplinaId).Distinct)
                dados.Disciplinas(d.Key) = d.Value.NomeExtenso
            Next

            For Each p In UtilService.DaIdentProfs(dados.Horario.Select(Function(x) x.ProfessorId).Distinct)
                dados.Professores(p.Key) = New ProfessorAula With {.Nome = p.Value.Nome, .Nif = p.Value.NumeroContribuinte}
            Next

            Dim limiteSumarios = FimDosSumarios(fim, sumariosAntesDe)

            ' First set: summaries tied to a shift, read with the school-year clause unless a
            ' teacher is given.
            dados.Sumarios = LerSumarios(
                BdItem.GalmelioProfissional,
                SqlSumariosProfissional,
                SubSistema.Profissional.App,
                anoLetivo, inicio, limiteSumarios,
                FiltroDosSumarios(dados, idProfessor, True))

            ' Second set: shift-less summaries, always restricted to the timetable classes, or to
            ' nothing when there are none. Each LerSumarios call removes repeats only within its
            ' own result.
            dados.Sumarios.AddRange(LerSumarios(
                                        BdItem.GalmelioProfissional,
                                        SqlSumariosTTProfissional,
                                        SubSistema.Profissional.App,
                                        anoLetivo, inicio, limiteSumarios,
                                        FiltroDosSumarios(dados, idProfessor, False)))
            ' Caches active shift assignments per "class#discipline" key. The query runs only when
            ' there are class ids, because an empty IN list would be invalid SQL.
            Dim turnosCache As New Dictionary(Of String, List(Of DataRow))
            Dim chavesTurmaDisciplina = dados.Horario.Select(Function(x) x.TurmaId).Where(Function(x) x > 0).Distinct.ToList
            If chavesTurmaDisciplina.Any Then
                For Each a As DataRow In SQL.Q(BdItem.GalmelioProfissional, String.Format(SqlTodosTurnosProfissional, String.Join(",", chavesTurmaDisciplina)), SQL.EmptyParam).Rows
                    Dim turma As Integer = a.Try("TurmaId", 0)
                    Dim disciplina As Integer = a.Try("DisciplinaId", 0)
                    Dim key As String = turma & "#" & disciplina
                    If Not turnosCache.ContainsKey(key) Then
                        turnosCache(key) = New List(Of DataRow)
                    End If
                    turnosCache(key).Add(a)
                Next
            End If

            ' Tells whether the teacher covers every shift of a discipline in a class. It is true
            ' when the highest shift number is above 1 and equals the number of rows for this
            ' teacher. Example: shifts 1 and 2 with rows for this teacher on both give 2 = 2, so
            ' the result is True. Only shift 1 gives a count of 1, so the result is False. A
            ' discipline whose only shift is 1 is always False. Zero ids or a missing cache entry
            ' also give False.
            Dim daTodosTurnos = Function(turmaId As Integer, disciplinaId As Integer, professorId As Integer)
                                    If turmaId = 0 OrElse disciplinaId = 0 OrElse professorId = 0 Then
                                        Return False
                                    End If
                                    Dim linhas As List(Of DataRow) = Nothing
                                    If Not turnosCache.TryGetValue(turmaId & "#" & disciplinaId, linhas) Then
                                        Return False
                                    End If
                                    Dim maiorTurno = linhas.Max(Function(r) r.Try("Turno", 0))
                                    Dim turnosDoProfessor = linhas.Where(Function(r) r.Try("ProfessorId", 0) = professorId).Count
                                    Return maiorTurno > 1 AndAlso maiorTurno = turnosDoProfessor
                                End Function

            ' Absence lookup for the professional app; unlike the regular call, it passes True as
            ' the last argument of TemFalta.
            Dim lukFaltas = New LookupFaltasProfessor(inicio, fim, SubSistema.Profissional.App, 0)

            dados.TemFalta = Function(l) lukFaltas.TemFalta(l.ProfessorId, l.Dia, l.HoraInicio, l.HoraTermo, l.TurmaId, l.DisciplinaId, l.GrupoOpcaoId, l.TipoDisciplinaId, l.Turno, True)
            ' Distribution checks go through SemDistribuicaoProfissional with the lookup and the
            ' all-shifts test above.
            dados.SemDistribuicao = Function(l) SemDistribuicaoProfissional(l, distribuicao, daTodosTurnos)
            ' Returns 0 because professional rows already carry their matrix id from the timetable
            ' query.
            dados.IdMatriz = Function(l) 0

            Return Montar(dados)
        End With

    End Function

    ''' <summary>
    ''' Ends summary reading on the day before sumariosAntesDe when that day is earlier than fim.
    ''' Example: fim on a Friday and sumariosAntesDe on the Wednesday gives the Tuesday. A later or
    ''' missing sumariosAntesDe leaves fim unchanged.
    ''' </summary>
    Private Shared Function FimDosSumarios(fim As Date, sumariosAntesDe As Date?) As Date
        If sumariosAntesDe.HasValue AndAlso sumariosAntesDe.Value.Date.AddDays(-1) < fim Then
            Return sumariosAntesDe.Value.Date.AddDays(-1)
        End If
        Return fim
    End Function

    ''' <summary>
    ''' Returns the SQL fragment that follows the summary where clause, built from the distinct
    ''' class ids of the timetable. With a teacher filter, or when comAnoLetivo is False, only those
    ''' classes count, and an empty list yields " and 1 = 0" so no rows come back. Otherwise
    ''' summaries from offers of the school year are accepted too. Example: classes 5 and 8 give "
    ''' and (s.Fk_Turma in (5,8) or s.FK_OfertaTurno in (select ...))". With no classes only the
    ''' year clause remains.
    ''' </summary>
    Private Shared Function FiltroDosSumarios(dados As DadosAulas, idProfessor As Integer, comAnoLetivo As Boolean) As String
        Dim listaTurmas = String.Join(",", dados.Horario.Select(Function(x) x.TurmaId).Distinct)
        If idProfessor > 0 OrElse Not comAnoLetivo Then
            Return If(listaTurmas = "", " and 1 = 0", " and s.Fk_Turma in (" & listaTurmas & ")")
        Else
            Dim clausulaAnoLetivo = "s.FK_OfertaTurno in (" & SqlOfertasDoAnoLetivo & ")"
            Return If(listaTurmas = "", " and " & clausulaAnoLetivo, " and (s.Fk_Turma in (" & listaTurmas & ") or " & clausulaAnoLetivo & ")")
        End If
    End Function

    ''' <summary>
    ''' The SQL Server hint "option (recompile)" compiles a new plan on each run. The filter text
    ''' and the size of the class list vary from call to call.
    ''' </summary>
    Private Shared Function ComFiltro(sqlBase As String, filtro As String) As String
        Return sqlBase & filtro & " option (recompile)"
    End Function

    ''' <summary>
    ''' Runs a summary query with the year and the date-only bounds, then keeps the first row for
    ''' each Id#GrupoOpcaoId#TipoDisciplinaId combination. Each Chave field and its plain
    ''' counterpart are filled from the same column. Exportavel is True only for the value 1, and a
    ''' null DataEscrita stays an empty nullable date.
    ''' </summary>
    Private Shared Function LerSumarios(bd As BdItem,
                                       sqlSumarios As String,
                                       app As AppItem,
                                       anoLetivo As Integer,
                                       inicio As Date,
                                       fim As Date,
                                       filtro As String
                                       ) As List(Of AulaSumario)
        Dim dtSumarios = SQL.Q(bd,
                               ComFiltro(sqlSumarios, filtro),
                               Parameter("AnoLetivo", anoLetivo),
                               Parameter("Inicio", inicio.Date),
                               Parameter("Fim", fim.Date))

        Dim seen As New HashSet(Of String)
        Dim result As New List(Of AulaSumario)
        For Each dr As DataRow In dtSumarios.Rows
            Dim idSumario As Integer = dr.Try("Id", 0)
            ' Example: summary 42 returned twice with TipoDisciplinaId 3 is kept once. Returned
            ' with 3 and then 4, it is kept twice and can attach to two different lessons in
            ' Montar.
            If seen.Add(idSumario & "#" & dr.Try("GrupoOpcaoId", 0) & "#" & dr.Try("TipoDisciplinaId", 0)) Then
                result.Add(New AulaSumario With {
                           .Id = idSumario,
                           .App = app,
                           .ChaveTurmaId = dr.Try("ChaveTurmaId", 0),
                           .ChaveDisciplinaId = dr.Try("ChaveDisciplinaId", 0),
                           .DataSumario = dr.Try(Of Date)("DataSumario", Date.MinValue),
                           .HoraInicio = dr.Try("HoraInicio"),
                           .HoraTermo = dr.Try("HoraTermo"),
                           .ChaveTurno = dr.Try("Turno", 0),
                           .Turno = dr.Try("Turno", 0),
                           .ChaveGrupoOpcaoId = dr.Try("GrupoOpcaoId", 0),
                           .GrupoOpcaoId = dr.Try("GrupoOpcaoId", 0),
                           .ChaveTipoDisciplinaId = dr.Try("TipoDisciplinaId", 0),
                           .TipoDisciplinaId = dr.Try("TipoDisciplinaId", 0),
                           .TipoDisciplinaSecundario = dr.Try("TipoDisciplinaSecundario"),
                           .ProfessorId = dr.Try("ProfessorId", 0),
                           .EscolaId = dr.Try("EscolaId", 0),
                           .MatrizCurricularId = dr.Try("MatrizCurricularId", 0),
                           .TurmaId = dr.Try("TurmaId", 0),
                           .AnoId = dr.Try("AnoId", 0),
                           .DisciplinaId = dr.Try("DisciplinaId", 0),
                           .Descricao = If(dr.IsNull("Descricao"), Nothing, CStr(dr("Descricao"))),
                           .SemNumeracao = dr.Try(Of Boolean)("SemNumeracao", False),
                           .NumeracaoCanceladaPelaGestao = dr.Try(Of Boolean)("NumeracaoCanceladaPelaGestao", False),
                           .ProfessorQueFoiSubstituidoId = dr.Try("ProfessorQueFoiSubstituidoId", 0),
                           .OfertaTurnoDiscSubstituidaId = dr.Try("OfertaTurnoDiscSubstituidaId", 0),
                           .OfertaTurnoId = dr.Try("OfertaTurnoId", 0),
                           .Exportavel = dr.Try("Exportavel", 0) = 1,
                           .DataEscrita = If(dr.IsNull("DataEscrita"), New Date?, CType(dr("DataEscrita"), Date))
                    })
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Builds the text key that joins timetable rows to summaries: day as yyyyMMdd, then the hours
    ''' as given, then the class, discipline, group, type and shift ids. Example: class 12,
    ''' discipline 7, group 0, type 0, shift 1 from 08:15 to 09:05 gives
    ''' "yyyyMMdd#08:15#09:05#12#7#0#0#1". The hours are compared as text, so both sources must
    ''' format them alike to match.
    ''' </summary>
    Private Shared Function Chave(dia As Date, horaInicio As String, horaTermo As String, turma As Integer, disciplina As Integer, grupo As Integer, tipo As Integer, turno As Integer) As String
        Return String.Join("#", dia.ToString("yyyyMMdd"), horaInicio, horaTermo, CStr(turma), CStr(disciplina), CStr(grupo), CStr(tipo), CStr(turno))
    End Function

    ''' <summary>
    ''' Works in three passes. The first creates one Aula per timetable key and adds a teacher entry
    ''' for each row. The second attaches each summary to its lesson, creating lessons for summaries
    ''' that match no row. The third sets the final state of each teacher entry from the summaries
    ''' and signatures.
    ''' </summary>
    Friend Shared Function Montar(dados As DadosAulas) As List(Of Aula)
        Dim aulas As New List(Of Aula)

        Dim aulasCache As New Dictionary(Of String, Aula)
        ' The counter grows for every row, skipped ones included, so Ordem is the row's position
        ' in dados.Horario.
        Dim ordem As Integer = 0
        For Each linha In dados.Horario
            ordem += 1
            If linha.App = SubSistema.Encomendas.App Then Continue For
            Dim turma As TurmaAula = Nothing
            ' A row is kept when its class is unknown or belongs to the requested school year.
            ' Unknown classes get an empty TurmaAula below, so their year, school and designation
            ' stay at defaults.
            If Not dados.Turmas.TryGetValue(linha.TurmaId, turma) OrElse turma.AnoLectivo = dados.AnoLetivo Then
                ' The lesson's end (day plus HoraTermo) must fall within the requested range, so a
                ' lesson is counted only once it has ended inside the range.
                If linha.ProfessorId >= 0 AndAlso TalroZoExtensions.AddTime(linha.Dia, linha.HoraTermo).IsBetween(dados.Inicio, dados.Fim) Then
                    Dim key = Chave(linha.Dia, linha.HoraInicio, linha.HoraTermo, linha.TurmaId, linha.DisciplinaId, linha.GrupoOpcaoId, linha.TipoDisciplinaId, linha.Turno)
                    Dim aula As Aula = Nothing
                    ' Rows with the same key share one lesson, so each teacher in the same slot
                    ' becomes one more Docentes entry.
                    If Not aulasCache.TryGetValue(key, aula) Then
                        If turma Is Nothing Then
                            turma = New TurmaAula()
                        End If
                        Dim escola As EscolaAula = Nothing
                        If Not dados.Escolas.TryGetValue(turma.EscolaId, escola) Then
                            escola = New EscolaAula()
                        End If
                        ' A year or discipline missing from the dictionaries leaves the name as
                        ' Nothing.
                        Dim anoId As String = Nothing
                        dados.Anos.TryGetValue(turma.AnoId, anoId)
                        Dim disciplina As String = Nothing
                        dados.Disciplinas.TryGetValue(linha.DisciplinaId, disciplina)
                        aula = New Aula With {
                              .App = linha.App,
                           .Dia = linha.Dia,
                           .HoraInicio = linha.HoraInicio,
                           .HoraTermo = linha.HoraTermo,
                           .TurmaId = linha.TurmaId,
                           .DisciplinaId = linha.DisciplinaId,
                           .GrupoOpcaoId = linha.GrupoOpcaoId,
                           .TipoDisciplinaId = linha.TipoDisciplinaId,
                           .Turno = linha.Turno,
                           .AnoId = turma.AnoId,
                           .Ano = anoId,
                           .Turma = turma.Designacao,
                           .EscolaId = turma.EscolaId,
                           .Escola = escola.Nome,
                           .CodigoEscolaMISI = escola.CodigoMISI,
                           .Disciplina = disciplina
                        }
                        aulasCache(key) = aula
                        aulas.Add(aula)
                    End If
                    Dim docente As ProfessorAula = Nothing
                    If Not dados.Professores.TryGetValue(linha.ProfessorId, docente) Then
                        docente = New ProfessorAula()
                    End If
                    ' Each kept row adds an entry, even if the same teacher appears twice.
                    ' Elaborado is only a provisional state here; the last pass may lower it.
                    aula.Docentes.Add(New AulaDocente With {
                                    .ProfessorId = linha.ProfessorId,
                                    .Professor = docente.Nome & If(dados.SemDistribuicao.Invoke(linha), " (*)", ""),
                                    .ProfessorNIF = docente.Nif,
                               .MatrizCurricularId = If(linha.MatrizCurricularId > 0, linha.MatrizCurricularId, dados.IdMatriz.Invoke(linha)),
                               .Estado = If(dados.TemFalta.Invoke(linha),
                                            SumariosService.EstadoEventoEmFalta.Falta,
                                            SumariosService.EstadoEventoEmFalta.Elaborado),
                               .Ordem = ordem
                    })
                End If
            End If
        Next

        ' Summaries whose key matches no timetable row get a lesson with NoHorario False and no
        ' teachers. That lesson is returned but produces no events in EventosEmFalta.
        For Each sumario In dados.Sumarios
            Dim key = Chave(sumario.DataSumario, sumario.HoraInicio, sumario.HoraTermo, sumario.ChaveTurmaId, sumario.ChaveDisciplinaId, sumario.ChaveGrupoOpcaoId, sumario.ChaveTipoDisciplinaId, sumario.ChaveTurno)
            Dim aula As Aula = Nothing
            If Not aulasCache.TryGetValue(key, aula) Then
                aula = New Aula With {
                .App = sumario.App,
                .Dia = sumario.DataSumario.Date,
                .HoraInicio = sumario.HoraInicio,
                .HoraTermo = sumario.HoraTermo,
                .TurmaId = sumario.ChaveTurmaId,
                .DisciplinaId = sumario.ChaveDisciplinaId,
                .GrupoOpcaoId = sumario.ChaveGrupoOpcaoId,
                .TipoDisciplinaId = sumario.ChaveTipoDisciplinaId,
                .Turno = sumario.ChaveTurno,
                .AnoId = sumario.AnoId,
                .EscolaId = sumario.EscolaId,
                .NoHorario = False
              }
                aulasCache(key) = aula
                aulas.Add(aula)
            End If
            aula.Sumarios.Add(sumario)
        Next

        ' Falta is final. A lesson without summaries makes the others NaoElaborado. A Galmelio
        ' lesson that has summaries, none of them signed by this teacher, gives NaoAssinado,
        ' except for teacher id 0. Every other entry stays Elaborado, so professional lessons
        ' never become NaoAssinado.
        For Each aula In aulas
            For Each docente In aula.Docentes
                Dim d = docente
                If d.Estado <> SumariosService.EstadoEventoEmFalta.Falta Then
                    If Not aula.Sumarios.Any Then
                        d.Estado = SumariosService.EstadoEventoEmFalta.NaoElaborado
                    ElseIf aula.App = SubSistema.Galmelio.App AndAlso d.ProfessorId <> 0 AndAlso Not aula.Sumarios.Any(Function(s) s.Assinaturas.Contains(d.ProfessorId)) Then
                        d.Estado = SumariosService.EstadoEventoEmFalta.NaoAssinado
                    End If
                End If
            Next
        Next
        Return aulas
    End Function

#End Region

#Region "Distribuições no profissional"

    ''' <summary>
    ''' Argument order is professor, class, group, discipline. The ToLookup in GetAulasProfissional
    ''' and SemDistribuicaoProfissional must build the key in the same order.
    ''' </summary>
    Friend Shared Function ChaveDistribuicaoProfissional(professor As Integer, turma As Integer, grupo As Integer, disciplina As Integer) As String
        Return String.Join("#", CStr(professor), CStr(turma), CStr(grupo), CStr(disciplina))
    End Function

    ''' <summary>
    ''' Returns True when the teacher should be flagged as lacking a distribution for this row. A
    ''' missing key gives an empty sequence from the lookup. With shift 0, a teacher who does not
    ''' cover every shift is flagged at once. Otherwise all of the teacher's distributions for the
    ''' key are checked. With a numbered shift, only distributions for that shift are checked. The
    ''' flag is set only when there is at least one such distribution and none has the lesson day
    ''' within its start and end. Example: shift 2 with one distribution ending before the lesson
    ''' day gives True, while no distribution for shift 2 at all gives False.
    ''' </summary>
    Friend Shared Function SemDistribuicaoProfissional(l As LinhaHorario, distribuicao As ILookup(Of String, DistribuicaoProfissional), daTodosTurnos As Func(Of Integer, Integer, Integer, Boolean)) As Boolean
        Dim dd = distribuicao.Item(ChaveDistribuicaoProfissional(l.ProfessorId, l.TurmaId, l.GrupoOpcaoId, l.DisciplinaId))
        Dim relevantes As IEnumerable(Of DistribuicaoProfissional)
        If l.Turno = 0 Then
            If Not daTodosTurnos.Invoke(l.TurmaId, l.DisciplinaId, l.ProfessorId) Then
                Return True
            End If
            relevantes = dd
        Else
            relevantes = dd.Where(Function(x) x.Turno = l.Turno)
        End If
        Return relevantes.Any AndAlso
            Not relevantes.Any(Function(x) l.Dia.IsBetween(x.Inicio, x.Fim))
    End Function

#End Region

End Class
End Namespace
