' Works out, for a turma, whether the semester-based evaluation organization applies and which
' periods (momentos) it has. Most lookups use the same gate: load ConfigTurmaAvaliacaoSemestres
' from the DadosExtra service, require IsOrganizacaoValida, then call
' VerificaConfiguracaoUsaSemestresByTurmaId. That call checks that the school uses semesters and
' that the turma's school year is at or after AnoInicialSemestres. Past the gate, methods filter
' Periodos, usually dropping Intercalar entries, to answer date questions: which period holds a
' date, which classic periods an enrolment spans, and start/end windows around the active period.
' Without semesters, three classic periods are built from the school-year dates.
Imports InovarDal
Imports InovarDal.Dal2EfExtensions
Imports InovarDal.DataAcessFactorys
Imports InovarDal.DataStructRegular
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared

Namespace Semestres
Public Class MomentosAvaliacaoHelper
    ''' <summary>
    ''' The text comes from the enum's ToString in lower case, so renaming an
    ''' Organizacao.TipoOrganizacao member changes the wording shown; "período" covers the
    ''' no-organization case.
    ''' </summary>
    Public Shared Function GetDescricaoTipoMomento(app As AppItem, idTurma As Integer) As String
        Dim tipo As Organizacao.TipoOrganizacao = MomentosAvaliacaoHelper.GetTipoOrganizacao(app, idTurma)
        If tipo = Organizacao.TipoOrganizacao.SemOrganizacao Then
            Return "período"
        Else
            Return tipo.ToString.ToLower()
        End If
    End Function

    ''' <summary>
    ''' Falls back to SemOrganizacao in three cases: no semester config passes the gate, the
    ''' organization is not valid, or OrganizacaoFactory finds no organization for the stored id.
    ''' </summary>
    Public Shared Function GetTipoOrganizacao(app As AppItem, idTurma As Integer) As Organizacao.TipoOrganizacao
        Dim cfigTurma As ConfigTurmaAvaliacaoSemestres = MomentosAvaliacaoHelper.GetConfigSeUsaSemestres(idTurma, app)
        If cfigTurma IsNot Nothing AndAlso cfigTurma.IsOrganizacaoValida() Then
            Dim org As Organizacao = OrganizacaoFactory.GetById(cfigTurma.IdOrganizacao)
            If org IsNot Nothing Then
                Return org.Tipo
            End If
        End If
        Return Organizacao.TipoOrganizacao.SemOrganizacao
    End Function

    ''' <summary>
    ''' The school/year gate runs before the config is read, so turmas where semesters do not apply
    ''' never hit the DadosExtra service; Nothing means either the gate or the validity check
    ''' failed.
    ''' </summary>
    Public Shared Function GetConfigSeUsaSemestres(idTurma As Integer, app As AppItem) As ConfigTurmaAvaliacaoSemestres

        If MomentosAvaliacaoHelper.VerificaConfiguracaoUsaSemestresByTurmaId(idTurma, app) Then
            Dim cfigTurma As ConfigTurmaAvaliacaoSemestres
            cfigTurma = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)
            If cfigTurma IsNot Nothing AndAlso cfigTurma.IsOrganizacaoValida Then
                Return cfigTurma
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Convenience overload for the Basico app.
    ''' </summary>
    Public Shared Function VerificaTurmaUsaSemestres(idTurma As Integer) As Boolean
        Return VerificaTurmaUsaSemestres(idTurma, AppItem.Basico)
    End Function

    ''' <summary>
    ''' Same gate and validity check as GetConfigSeUsaSemestres, answered as a Boolean instead of
    ''' returning the config.
    ''' </summary>
    Public Shared Function VerificaTurmaUsaSemestres(idTurma As Integer, app As AppItem) As Boolean

        If MomentosAvaliacaoHelper.VerificaConfiguracaoUsaSemestresByTurmaId(idTurma, app) Then

            Dim cfigTurma As ConfigTurmaAvaliacaoSemestres
            cfigTurma = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)
            Return cfigTurma IsNot Nothing AndAlso cfigTurma.IsOrganizacaoValida

        End If
        Return False
    End Function

    ''' <summary>
    ''' Loads the enrolment by key; an enrolment with an empty DataMatricula (as judged by
    ''' UtilService.Empty) is treated as covering no momento at all.
    ''' </summary>
    Public Shared Function IsMomentoAbrangidoPelaDataMatricula(pkMatricula As Integer,
        allMomentos As List(Of OrganizacaoPeriodo), momento As OrganizacaoPeriodo) As Boolean

        Dim Matricula = New DALENSINOBASICO.Matricula(pkMatricula)
        Dim util = New TalroZo.GLOBAL_.UtilService
        If util.Empty(Matricula.DataMatricula) Then
            Return False
        End If

        Return IsMomentoAbrangidoPelaDataMatricula(allMomentos, momento, Matricula.DataMatricula, Matricula.DataSituacaoDaMatricula)

    End Function
    ''' <summary>
    ''' Intercalar momentos are judged by their base period, found in allMomentos through
    ''' IdOrganizacaoPeriodoBase. If that base is not in the list, or momento itself is Nothing
    ''' after that step, the answer is True.
    ''' </summary>
    Public Shared Function IsMomentoAbrangidoPelaDataMatricula(allMomentos As List(Of OrganizacaoPeriodo),
        momento As OrganizacaoPeriodo, dataMatricula As DateTime, dataSituacao As DateTime) As Boolean

        Dim momentoRef As OrganizacaoPeriodo = momento
        If momento.Intercalar Then
            momentoRef = allMomentos.Find(Function(x) x.Id = momento.IdOrganizacaoPeriodoBase)
        End If

        If momentoRef Is Nothing Then
            Return True
        End If

        ' A situation date with year 1900 or earlier, such as the default DateTime, counts as
        ' unset; the situation rules are then skipped and only the enrolment date decides.
        If IsDate(dataSituacao) AndAlso dataSituacao.Year > 1900 Then
            Dim inicioRef As Date = momentoRef.Inicio
            ' A situation date inside the reference period always counts as covered, whatever the
            ' enrolment date.
            If dataSituacao.IsBetween(inicioRef, momentoRef.Fim) Then
                Return True
            End If

            ' Finds the nearest non-intercalar period starting before the reference one. Example:
            ' previous period ends 15 Dec and reference starts 3 Jan. A situation date of 10 Dec
            ' is before 16 Dec, so the result is False. A date of 20 Dec passes this check and
            ' falls through to the enrolment test.
            Dim periodoAnterior As OrganizacaoPeriodo =
            allMomentos.OrderByDescending(Function(x) x.Inicio).FirstOrDefault(Function(x) x.Intercalar = False _
                             AndAlso x.Inicio < inicioRef)

            If periodoAnterior IsNot Nothing Then
                If dataSituacao < periodoAnterior.Fim.AddDays(1) Then
                    Return False
                End If

            End If
        End If

        ' Covered when enrolment happened on or before the reference period's end. Example: Fim 31
        ' Mar, enrolled 1 Apr gives False.
        If dataMatricula <= momentoRef.Fim Then
            Return True
        End If

        Return False
    End Function


    ''' <summary>
    ''' Returns (usesSemesters, PeriodoClassico numbers the enrolment spans). The database is always
    ''' Basico. Item1 is False with an empty list when the config is missing or invalid, or the gate
    ''' fails. Only non-intercalar periods with a nonzero PeriodoClassico are considered.
    ''' </summary>
    Public Shared Function Get_PeriodosQueDataMatriculaAbrangeSeUsaSemestres(idTurma As Integer,
       dataMatricula As DateTime, dataSituacao As DateTime) As Tuple(Of Boolean, List(Of Integer))

        Dim usaSemestre As Boolean = False
        Dim rslt As New List(Of Integer)
        Dim cfigT As ConfigTurmaAvaliacaoSemestres
        ' Here the config is read before the gate, the reverse of the order in
        ' GetConfigSeUsaSemestres.
        cfigT = DadosExtraTurmaFactory.GetService(AppItem.Basico).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)

        If cfigT IsNot Nothing AndAlso cfigT.IsOrganizacaoValida AndAlso VerificaConfiguracaoUsaSemestresByTurmaId(idTurma) Then


            usaSemestre = True

            For Each p In cfigT.Periodos.Where(Function(x) x.Intercalar = False AndAlso x.PeriodoClassico <> 0)


                If IsDate(dataSituacao) AndAlso dataSituacao.Year > 1900 Then

                    Dim inicioP As Date = p.Inicio
                    ' Like IsMomentoAbrangidoPelaDataMatricula, but a situation date inside p
                    ' gives no automatic inclusion; the enrolment test below must still pass.
                    Dim periodoAnterior As OrganizacaoPeriodo =
                    cfigT.Periodos.OrderByDescending(Function(x) x.Inicio) _
                                  .FirstOrDefault(Function(x) x.Intercalar = False _
                                          AndAlso x.PeriodoClassico <> 0 _
                                          AndAlso x.Inicio < inicioP)

                    ' The effective start of p is the day after the previous period's Fim, so any
                    ' gap between periods belongs to the later one. The first period keeps its own
                    ' Inicio. Example: P1 ends 15 Dec, P2 starts 3 Jan, situation date 10 Dec.
                    ' P2's effective start is 16 Dec, so P2 is skipped.
                    Dim inicioPeriodoAtual As Date = If(periodoAnterior IsNot Nothing, periodoAnterior.Fim.AddDays(1), p.Inicio)
                    If dataSituacao < inicioPeriodoAtual Then
                        Continue For
                    End If
                End If


                ' An enrolment after p.Fim excludes p, even if the situation date allowed it.
                If dataMatricula <= p.Fim Then
                    rslt.Add(p.PeriodoClassico)
                End If

            Next

        End If

        Return Tuple.Create(usaSemestre, rslt)
    End Function
    ''' <summary>
    ''' Matches on PeriodoClassico across all periods, intercalar included, and returns the first
    ''' hit; Nothing when the gate fails or no period has that number.
    ''' </summary>
    Public Shared Function GetPeriodoFromClassicoSeUsaSemestres(idTurma As Integer, periodoClassico As Integer) As OrganizacaoPeriodo

        Dim cfigT As ConfigTurmaAvaliacaoSemestres
        cfigT = DadosExtraTurmaFactory.GetService(AppItem.Basico).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)

        If cfigT IsNot Nothing AndAlso cfigT.IsOrganizacaoValida AndAlso VerificaConfiguracaoUsaSemestresByTurmaId(idTurma) Then

            Return cfigT.Periodos.FirstOrDefault(Function(x) x.PeriodoClassico = periodoClassico)

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Uses a three-step fallback over non-intercalar periods: the one containing data, else the
    ''' latest one starting before data, else the earliest one. With a config holding any
    ''' non-intercalar period, a result always comes back. Example: Sep 1–Dec 15 and Jan 3–Mar 31
    ''' with data = 20 Dec returns the September period; 1 Aug returns the earliest.
    ''' </summary>
    Public Shared Function GetPeriodoFromData(cfigT As ConfigTurmaAvaliacaoSemestres, data As Date) As OrganizacaoPeriodo
        If cfigT IsNot Nothing Then

            Dim rslt As OrganizacaoPeriodo = cfigT.Periodos.Where(Function(x) x.Intercalar = False).FirstOrDefault(Function(x) data.IsBetween(x.Inicio, x.Fim))
            If rslt IsNot Nothing Then
                Return rslt
            End If

            rslt = cfigT.Periodos.Where(Function(x) x.Intercalar = False) _
                                                 .OrderByDescending(Function(x) x.Inicio) _
                                                        .FirstOrDefault(Function(x) x.Inicio < data)
            If rslt IsNot Nothing Then
                Return rslt
            End If

            rslt = cfigT.Periodos.Where(Function(x) x.Intercalar = False).OrderBy(Function(x) x.Inicio).FirstOrDefault()
            Return rslt

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' The same fallback as GetPeriodoFromData, run only after the gate; keep the two in step when
    ''' changing either.
    ''' </summary>
    Public Shared Function GetPeriodoFromDataSeUsaSemestres(idTurma As Integer, data As Date, Optional app As AppItem = AppItem.Basico) As OrganizacaoPeriodo

        Dim cfigT = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)
        If cfigT IsNot Nothing AndAlso cfigT.IsOrganizacaoValida AndAlso VerificaConfiguracaoUsaSemestresByTurmaId(idTurma, app) Then

            Dim rslt As OrganizacaoPeriodo = cfigT.Periodos.Where(Function(x) x.Intercalar = False).FirstOrDefault(Function(x) data.IsBetween(x.Inicio, x.Fim))
            If rslt IsNot Nothing Then
                Return rslt
            End If

            rslt = cfigT.Periodos.Where(Function(x) x.Intercalar = False) _
                                                 .OrderByDescending(Function(x) x.Inicio) _
                                                        .FirstOrDefault(Function(x) x.Inicio < data)
            If rslt IsNot Nothing Then
                Return rslt
            End If

            rslt = cfigT.Periodos.Where(Function(x) x.Intercalar = False).OrderBy(Function(x) x.Inicio).FirstOrDefault()
            Return rslt

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Decides by school year alone, reading the Escola record with key 1; both the year threshold
    ''' and the UsaSemestres flag must hold.
    ''' </summary>
    Public Shared Function VerificaConfiguracaoUsaSemestres(anoLetivo As Integer) As Boolean

        Dim escola As New DALIDENT.Escola(1)
        Return anoLetivo >= escola.AnoInicialSemestres AndAlso escola.UsaSemestres

    End Function

    Public Shared Function VerificaConfiguracaoUsaSemestresByTurmaId(id As Integer) As Boolean

        Return VerificaConfiguracaoUsaSemestresByTurmaId(id, AppItem.Basico)
    End Function
    ''' <summary>
    ''' Returns False when the school does not use semesters. Otherwise it reads the turma's
    ''' AnoLectivo from the database of the given app and compares it with AnoInicialSemestres. Any
    ''' AppItem other than Basico or Profissional yields False.
    ''' </summary>
    Public Shared Function VerificaConfiguracaoUsaSemestresByTurmaId(id As Integer, app As AppItem) As Boolean

        Dim escola As New DALIDENT.Escola(1)
        If Not escola.UsaSemestres Then
            Return False
        ElseIf app = AppItem.Basico Then
            Dim anoLetivo As Integer = InovarDal.DALENSINOBASICO.DB _
                    .Select(DALENSINOBASICO.Turma.Columns.AnoLectivo) _
                    .From(InovarDal.DALENSINOBASICO.Tables.Turma) _
                    .Where(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma) _
                    .IsEqualTo(id) _
                    .ExecuteScalar(Of Integer)

            Return anoLetivo >= escola.AnoInicialSemestres
        ElseIf app = AppItem.Profissional Then
            Dim anoLetivo As Integer = BriteRix.DAL.DB _
                               .Select(BriteRix.DAL.Turma.Columns.AnoLectivo) _
                               .From(BriteRix.DAL.Tables.Turma) _
                               .Where(BriteRix.DAL.Turma.Columns.Pk_Turma) _
                               .IsEqualTo(id) _
                               .ExecuteScalar(Of Integer)

            Return anoLetivo >= escola.AnoInicialSemestres
        End If
        Return False
    End Function

    ''' <summary>
    ''' The last momento is identified by the fixed PeriodoClassico value 3 among non-intercalar
    ''' periods, not by date order.
    ''' </summary>
    Public Shared Function GetLastMomento(idTurma As Integer) As OrganizacaoPeriodo
        Dim cfigT As ConfigTurmaAvaliacaoSemestres
        cfigT = DadosExtraTurmaFactory.GetService(AppItem.Basico).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)
        If cfigT IsNot Nothing AndAlso cfigT.IsOrganizacaoValida AndAlso VerificaConfiguracaoUsaSemestresByTurmaId(idTurma) Then


            Return cfigT.Periodos.Where(Function(x) x.Intercalar = False).FirstOrDefault(Function(x) x.PeriodoClassico = 3)

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns (earliest Inicio, latest Fim) of the non-intercalar periods; the two ends may come
    ''' from different periods. A missing config or no such period gives a pair of default Date
    ''' values.
    ''' </summary>
    Public Shared Function GetInicioFimTurma(configSemestre As ConfigTurmaAvaliacaoSemestres) As Tuple(Of Date, Date)
        If configSemestre Is Nothing Then
            Return Tuple.Create(Of Date, Date)(Nothing, Nothing)
        End If

        Dim momentosQueContam As List(Of OrganizacaoPeriodo) =
            configSemestre.Periodos.Where(Function(x) x.Intercalar = False).OrderBy(Function(x) x.Inicio).ToList()

        If momentosQueContam.Count = 0 Then
            Return Tuple.Create(Of Date, Date)(Nothing, Nothing)
        End If

        Dim inicioAno As Date = momentosQueContam.Min(Function(x) x.Inicio)
        Dim fimAno As Date = momentosQueContam.Max(Function(x) x.Fim)

        Return Tuple.Create(inicioAno, fimAno)

    End Function
    Public Shared Function GetInicioFimTurma(app As AppItem, idTurma As Integer) As Tuple(Of Date, Date)

        Dim configSemestre As ConfigTurmaAvaliacaoSemestres = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)
        Return GetInicioFimTurma(configSemestre)
    End Function

    ''' <summary>
    ''' The active period comes from OrganizacaoFactory for the config's organization and is used as
    ''' is, with no Intercalar filter and no semester gate.
    ''' </summary>
    Public Shared Function GetInicioFimMomentoAtivo(idTurma As Integer, app As AppItem) As Tuple(Of Date, Date)
        Dim config As ConfigTurmaAvaliacaoSemestres = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)
        If config Is Nothing Then
            Return Tuple.Create(Of Date, Date)(Nothing, Nothing)
        End If
        Dim momento As OrganizacaoPeriodo = OrganizacaoFactory.GetPeriodoAtivo(config.IdOrganizacao)
        If momento Is Nothing Then
            Return Tuple.Create(Of Date, Date)(Nothing, Nothing)
        End If

        Return Tuple.Create(momento.Inicio, momento.Fim)

    End Function



    ''' <summary>
    ''' Periods whose Inicio year is 1900 or earlier count as undated and are dropped. Example:
    ''' active starts 3 Jan 2024 and the next starts 8 Apr 2024, giving (3 Jan, 7 Apr). With no
    ''' later period the result is (3 Jan, 31 Aug 2024).
    ''' </summary>
    Public Shared Function GetInicioMomentoAtivoFimProximo(periodoAtivo As OrganizacaoPeriodo, periodos As List(Of OrganizacaoPeriodo)) As Tuple(Of Date, Date)

        Dim momentosQueContam As List(Of OrganizacaoPeriodo) =
            periodos.Where(Function(x) x.Intercalar = False AndAlso x.Inicio.Year > 1900).OrderBy(Function(x) x.Inicio).ToList()

        ' This takes the nearest main period that starts after the active one.
        Dim momentoCorrente As OrganizacaoPeriodo = momentosQueContam.Find(Function(x) x.Inicio > periodoAtivo.Inicio)

        If momentoCorrente IsNot Nothing Then
            Return Tuple.Create(periodoAtivo.Inicio, momentoCorrente.Inicio.AddDays(-1))
        End If

        Return Tuple.Create(periodoAtivo.Inicio, New Date(periodoAtivo.Inicio.Year, 8, 31).Date)
    End Function

    ''' <summary>
    ''' Returns Nothing, not a default pair, when the config is missing or has no periods.
    ''' </summary>
    Public Shared Function GetInicioMomentoAtivoFimProximo(periodoAtivo As OrganizacaoPeriodo, idTurma As Integer, app As AppItem) As Tuple(Of Date, Date)

        Dim config As ConfigTurmaAvaliacaoSemestres = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)
        If config Is Nothing OrElse config.Periodos Is Nothing OrElse config.Periodos.Any = False Then
            Return Nothing
        End If

        Return GetInicioMomentoAtivoFimProximo(periodoAtivo, config.Periodos)

    End Function
    ''' <summary>
    ''' The active period must be among the dated non-intercalar periods, matched by Id, or the
    ''' result is Nothing. Unlike the other overloads, the end is the next period's Inicio itself,
    ''' not the day before; with no next period it is the active period's own Fim.
    ''' </summary>
    Public Shared Function GetInicioMomentoAtivoFimProximo(idTurma As Integer, app As AppItem) As Tuple(Of Date, Date)

        Dim config As ConfigTurmaAvaliacaoSemestres = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)
        If config Is Nothing OrElse config.Periodos Is Nothing OrElse config.Periodos.Any = False Then
            Return Nothing
        End If

        Dim momentosQueContam As List(Of OrganizacaoPeriodo) =
            config.Periodos.Where(Function(x) x.Intercalar = False AndAlso x.Inicio.Year > 1900).OrderBy(Function(x) x.Inicio).ToList()

        Dim momentoAtivo As OrganizacaoPeriodo = OrganizacaoFactory.GetPeriodoAtivo(config.IdOrganizacao)
        Dim momentoAtualConf As OrganizacaoPeriodo = momentosQueContam.Find(Function(x) x.Id = momentoAtivo.Id)
        If momentoAtualConf Is Nothing Then
            Return Nothing
        End If

        Dim momentoCorrente As OrganizacaoPeriodo = momentosQueContam.Find(Function(x) x.Inicio > momentoAtualConf.Inicio)

        If momentoCorrente IsNot Nothing Then
            Return Tuple.Create(momentoAtualConf.Inicio, momentoCorrente.Inicio)
        End If

        Return Tuple.Create(momentoAtualConf.Inicio, momentoAtualConf.Fim)

    End Function


    ''' <summary>
    ''' No semester gate or organization check here; a missing config just gives an empty list.
    ''' </summary>
    Public Shared Function GetAllMomentosPrincipais(idTurma As Integer, app As AppItem) As List(Of OrganizacaoPeriodo)
        Dim cfigT As ConfigTurmaAvaliacaoSemestres = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)
        If cfigT Is Nothing Then
            Return New List(Of OrganizacaoPeriodo)
        End If
        Return cfigT.Periodos.FindAll(Function(x) x.Intercalar = False)
    End Function

    ''' <summary>
    ''' Keeps periods that have an end date, intercalar ones included.
    ''' </summary>
    Public Shared Function GetAllMomentos(idTurma As Integer, app As AppItem) As List(Of OrganizacaoPeriodo)
        Dim cfigT As ConfigTurmaAvaliacaoSemestres = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)
        If cfigT Is Nothing Then
            Return New List(Of OrganizacaoPeriodo)
        End If
        Return cfigT.Periodos.FindAll(Function(x) x.TemDataFim)
    End Function

    ''' <summary>
    ''' Maps turma id to IdOrganizacao, leaving out turmas without a valid config. Assignment by
    ''' indexer makes a repeated turma id overwrite instead of throwing.
    ''' </summary>
    Public Shared Function GetIdsOrganizacoesByIdsTurmas(idsTurmas As List(Of Integer), Optional app As AppItem = AppItem.Basico) As Dictionary(Of Integer, Integer)
        Dim result As New Dictionary(Of Integer, Integer)
        For Each turmaId As Integer In idsTurmas
            Dim cfigT As ConfigTurmaAvaliacaoSemestres = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(turmaId)
            If cfigT IsNot Nothing AndAlso cfigT.IsOrganizacaoValida Then
                result.Item(turmaId) = cfigT.IdOrganizacao
            End If
        Next
        Return result
    End Function

    Public Shared Function GetIdsOrganizacoesDistintas(idsTurmas As List(Of Integer), Optional app As AppItem = AppItem.Basico) As List(Of Integer)
        Return GetIdsOrganizacoesByIdsTurmas(idsTurmas, app).Values.Distinct.ToList()
    End Function

    ''' <summary>
    ''' Queries GetPeriodoClassicoAtivo once per distinct organization, not once per turma, and
    ''' collects every turma whose organization is in classic period 3. Configs are read from Basico
    ''' only.
    ''' </summary>
    Public Shared Function GetIdsTurmasNo3Periodo(idsTurmas As List(Of Integer)) As List(Of Integer)
        Dim idsOrganizacoesByIdsTurmas = GetIdsOrganizacoesByIdsTurmas(idsTurmas)
        Dim rslt As New List(Of Integer)
        For Each idOrg In idsOrganizacoesByIdsTurmas.Values.Distinct()

            Dim tipoPeriodo As Integer = OrganizacaoFactory.GetPeriodoClassicoAtivo(idOrg)
            If tipoPeriodo = 3 Then
                rslt.AddRange(idsOrganizacoesByIdsTurmas.Where(Function(x) x.Value = idOrg).Select(Function(x) x.Key))
            End If

        Next

        Return rslt
    End Function

    ''' <summary>
    ''' Builds labels "&lt;NomeAbreviadoParaTurma&gt; &lt;Designacao&gt;" for the year's turmas
    ''' whose DadosExtra has no config or an IdOrganizacao not above 0. Basico is always scanned;
    ''' Profissional is scanned only when that subsystem exists. An unknown FK_Ano leaves the prefix
    ''' empty.
    ''' </summary>
    Public Shared Function GetListaTurmasSemConfig(anoLetivo As Integer) As List(Of String)

        Dim dtT As DataTable = Sql.Q(BdItem.Basico, "select FK_Ano, Designacao, DadosExtra from m_turma where anolectivo = @anoLetivo",
                                     Sql.Parameter("anoLetivo", anoLetivo))

        Dim dtTP As DataTable = Nothing
        If SubSistema.TemProfissional(False) Then
            dtTP = Sql.Q(BdItem.Profissional, "select FK_Ano, Designacao, DadosExtra from m_turma where anolectivo = @anoLetivo",
                                         Sql.Parameter("anoLetivo", anoLetivo))
        End If

        Dim rslt As New List(Of String)
        Dim colAnoEscalar As DALIDENT.NomeAnoEscolarCollection = New DALIDENT.NomeAnoEscolarCollection().Load()
        Dim dicAnoEscolar = colAnoEscalar.ToDictionary(Function(x) x.Pk_NomeAnoEscolar, Function(f) f.NomeAbreviadoParaTurma)


        For Each row As DataRow In dtT.Rows

            Dim dadosExtra As String = DataRows.Try(row, "DadosExtra")
            ' The config is parsed straight from the row's DadosExtra text instead of loaded by
            ' turma id, so one query serves all turmas.
            Dim cfig As ConfigTurmaAvaliacaoSemestres = (New DadosExtraTurmaService()).Get(Of ConfigTurmaAvaliacaoSemestres)(dadosExtra)
            If cfig Is Nothing OrElse Not cfig.IdOrganizacao > 0 Then
                Dim idAE As Integer = DataRows.Try(row, "FK_Ano", 0)
                Dim designacao As String = DataRows.Try(row, "Designacao")
                rslt.Add($"{Dictionaries.Try(dicAnoEscolar, idAE, "")} {designacao}")
            End If

        Next

        If dtTP IsNot Nothing Then

            For Each row As DataRow In dtTP.Rows

                Dim dadosExtra As String = DataRows.Try(row, "DadosExtra")
                Dim cfig As ConfigTurmaAvaliacaoSemestres = (New DadosExtraTurmaService()).Get(Of ConfigTurmaAvaliacaoSemestres)(dadosExtra)
                If cfig Is Nothing OrElse Not cfig.IdOrganizacao > 0 Then
                    Dim idAE As Integer = DataRows.Try(row, "FK_Ano", 0)
                    Dim designacao As String = DataRows.Try(row, "Designacao")
                    rslt.Add($"{Dictionaries.Try(dicAnoEscolar, idAE, "")} {designacao}")
                End If

            Next

        End If

        Return rslt

    End Function


    ''' <summary>
    ''' Same end rule as the list overload of GetInicioMomentoAtivoFimProximo, returned alone.
    ''' Callers must ensure a config exists for idTurma, since its Periodos are read without a
    ''' check.
    ''' </summary>
    Public Shared Function GetMaxDataSituacaoEF(periodoAtivo As OrganizacaoPeriodo, app As AppItem, idTurma As Integer) As Date

        Dim cfig As ConfigTurmaAvaliacaoSemestres = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)

        Dim momentosQueContam As List(Of OrganizacaoPeriodo) =
            cfig.Periodos.Where(Function(x) x.Intercalar = False AndAlso x.Inicio.Year > 1900).OrderBy(Function(x) x.Inicio).ToList()

        ' Same rule as GetInicioMomentoAtivoFimProximo: the day before the next main period by
        ' start date, otherwise 31 August.
        Dim momentoCorrente As OrganizacaoPeriodo = momentosQueContam.Find(Function(x) x.Inicio > periodoAtivo.Inicio)

        If momentoCorrente IsNot Nothing Then
            Return momentoCorrente.Inicio.AddDays(-1)
        End If

        Return New Date(periodoAtivo.Inicio.Year, 8, 31).Date
    End Function

    ''' <summary>
    ''' The Id is set to the classic number, so these synthetic periods carry ids 1 to 3 that refer
    ''' to no stored period; DesignacaoCurta reads like "2º P".
    ''' </summary>
    Private Shared Function GetMomentoFromPeriodoClassico(periodoClassico As Integer, inicio As Date, fim As Date, Optional isIntercalar As Boolean = False) As OrganizacaoPeriodo

        Dim result As New OrganizacaoPeriodo With {
            .PeriodoClassico = periodoClassico
        }

        result.Id = periodoClassico
        result.Designacao = periodoClassico.ToStringPeriodo(isIntercalar)
        result.DesignacaoCurta = periodoClassico & "º P"
        result.Inicio = inicio
        result.Fim = fim
        result.Intercalar = isIntercalar
        Return result

    End Function


    ''' <summary>
    ''' Always yields exactly three non-intercalar periods, numbered 1, 2, 3 in that order, with the
    ''' dates passed in.
    ''' </summary>
    Public Shared Function GetMomentosFromPeriodosClassicos(inicioP1 As Date, fimP1 As Date, inicioP2 As Date, fimP2 As Date, inicioP3 As Date, fimP3 As Date) As List(Of OrganizacaoPeriodo)
        Dim result As New List(Of OrganizacaoPeriodo)

        result.Add(GetMomentoFromPeriodoClassico(1, inicioP1, fimP1, False))
        result.Add(GetMomentoFromPeriodoClassico(2, inicioP2, fimP2, False))
        result.Add(GetMomentoFromPeriodoClassico(3, inicioP3, fimP3, False))

        Return result

    End Function


    ''' <summary>
    ''' Chooses semesters or classic periods by school year alone, with no turma involved.
    ''' </summary>
    Public Shared Function GetMomentosOuPeriodosByAnoLetivo(anoLetivo As Integer) As List(Of OrganizacaoPeriodo)
        Return GetMomentosOuPeriodosByAnoLetivo(anoLetivo, VerificaConfiguracaoUsaSemestres(anoLetivo))
    End Function

    ''' <summary>
    ''' Without semesters, the three classic periods come from the AnoLectivo row's P1–P3 dates.
    ''' With semesters, an empty list means no organization is available for the year.
    ''' </summary>
    Public Shared Function GetMomentosOuPeriodosByAnoLetivo(anoLetivo As Integer, usaSemestres As Boolean) As List(Of OrganizacaoPeriodo)

        If Not usaSemestres Then
            Dim allP As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, anoLetivo)
            Return GetMomentosFromPeriodosClassicos(allP.P1DataInicio, allP.P1DataFim, allP.P2DataInicio, allP.P2DataFim, allP.P3DataInicio, allP.P3DataFim)
        End If

        Dim allOrg As List(Of Organizacao) = OrganizacaoFactory.GetDisponiveisByAnoLetivo(anoLetivo)
        If allOrg Is Nothing OrElse Not allOrg.Any Then
            Return New List(Of OrganizacaoPeriodo)
        End If

        ' Only the first available organization is used, even when several are returned; its
        ' periods are then sorted by organization, start and id.
        Dim idOrganizacao As Integer = allOrg.Select(Function(x) x.Id).FirstOrDefault
        Dim momentos As List(Of OrganizacaoPeriodo) = OrganizacaoFactory.GetPeriodos({idOrganizacao}.ToList(), False)
        Return momentos.OrderBy(Function(x) x.IdOrganizacao).ThenBy(Function(x) x.Inicio).ThenBy(Function(x) x.Id).ToList()

    End Function


End Class

End Namespace
