' Decides which assessment instruments count toward a class's criteria-based grade for a given
' discipline, domain, option group, type and module, optionally on a specific date. The
' constructor loads the grid instruments that apply to the class's teaching level and the criteria
' rows for the class year. GETConfigDisciplina and GETConfigDominio then narrow those rows on each
' call to the matching domain configuration. The list methods build instrument-code strings from
' that domain's weights. Outside the Profissional_EnsinoContinua origin they may add every grid
' instrument when a period's weights fall short of 100. DataPeriodoDaData maps a date to period
' 1–3, or 0 if none, for the dated lists and InstrumentoContaParaCalculoCriteriosAvaliacao.
Imports InovarDal.IdentOrmModel.CriteriosSemestre
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports InovarDal.IdentOrmModel
Imports SubSonic
Imports BriteRix
Imports InovarDal.DataAcessFactorys
Imports InovarDal.DataAcessFactorys.CriteriosFactory

Namespace CriteriosDeAvaliacao

Public Class PerguntasAosCriterios


#Region "Campos"
    Dim idTurma As Integer
    ''' <summary>
    ''' School year used by DataPeriodoDaData to fetch period date ranges; criteria loading uses
    ''' dadosCursoTurma.anoLetivo instead.
    ''' </summary>
    Dim anoLetivo As Integer

    ''' <summary>
    ''' Criteria rows for the class year, set once in the constructor; every discipline lookup
    ''' filters this list.
    ''' </summary>
    Private instrumentosDaTurma As New List(Of AnosCriteriosAvaliacaoSemestres)
    ''' <summary>
    ''' Per-discipline cache filled lazily by GETConfigDisciplina; its values are deferred LINQ
    ''' queries over instrumentosDaTurma.
    ''' </summary>
    Private instrumentosDaDisciplina As Dictionary(Of Integer, IEnumerable(Of AnosCriteriosAvaliacaoSemestres)) = New Dictionary(Of Integer, IEnumerable(Of AnosCriteriosAvaliacaoSemestres))
    ''' <summary>
    ''' Grid instruments whose Aplicavel includes the class's teaching-level code, sorted by name;
    ''' this is the source of the "all grid instruments" top-up in the general lists.
    ''' </summary>
    Private instrumentos As List(Of ModelosDeInstrumentosDeAvaliacao.Instrumento) = New List(Of ModelosDeInstrumentosDeAvaliacao.Instrumento)
    ''' <summary>
    ''' Profissional_EnsinoContinua changes several rules: no organization lookup, the period is
    ''' always 1, there is no grid top-up, and the final check uses the per-period remaining weight.
    ''' </summary>
    Private origemDaAplicacao As AppItem
    Private dadosCursoTurma As TalroZo.Semestres.Criterios.Service.TurmaCursoAnoHelper
#End Region


    Public Sub New(idTurma As Integer, anoLetivo As Integer, AplicacaoOrigem As AppItem, idAno As Integer)
        Me.idTurma = idTurma
        Me.anoLetivo = anoLetivo
        Me.origemDaAplicacao = AplicacaoOrigem
        ' Supplies curriculum, year and school year for loading criteria, so it must be set before
        ' either CarregaInstrumentosCriteriosDaTuma call below.
        Me.dadosCursoTurma = Semestres.Criterios.Service.GetCursoEAnoDaTurma(idTurma, AplicacaoOrigem)

        'DEFINE OS INSTRUMENTOS DA TURMA:
        Dim sistema As New ModelosDeInstrumentosDeAvaliacao(anoLetivo)
        Dim nivelDeEnsinoDaTurma = ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.GetNivelEnsinoTurma(idTurma, AplicacaoOrigem).FirstOrDefault
        ' With no teaching level no grid instruments apply, so the top-up branches add nothing.
        If nivelDeEnsinoDaTurma Is Nothing Then

            instrumentos = New List(Of ModelosDeInstrumentosDeAvaliacao.Instrumento)
        Else
            Me.instrumentos = sistema.GetInstrumentos.
                Where(Function(x) x.Aplicavel.Contains(nivelDeEnsinoDaTurma.Codigo)).OrderBy(Function(x) x.Nome).ToList
        End If
        ' The fallback organization id, kept when no school organization is found and always kept
        ' for Profissional_EnsinoContinua.
        Me.idOrganizacao = -999999
        If AplicacaoOrigem <> AppItem.Profissional_EnsinoContinua Then
            Dim orgId = OrganizacaoFactory.GetIdByAnoLetivoETipo(anoLetivo, Organizacao.TipoOrganizacao.Escola)
            If orgId > 0 Then Me.idOrganizacao = orgId

            ' An idAno above zero overrides the class's own year; for example, idAno 0 falls back
            ' to dadosCursoTurma.idAno.
            CarregaInstrumentosCriteriosDaTuma(If(idAno > 0, idAno, dadosCursoTurma.idAno))
        Else
            ' The professional path always uses the class's own year; the idAno argument is
            ' ignored.
            CarregaInstrumentosCriteriosDaTuma()
        End If
    End Sub
    ''' <summary>
    ''' Both overloads read idOrganizacao, so the constructor sets it before calling them.
    ''' </summary>
    Private Sub CarregaInstrumentosCriteriosDaTuma()

        Me.instrumentosDaTurma = GetCriteriosByAno(dadosCursoTurma.idCurriculo, dadosCursoTurma.idAno, dadosCursoTurma.anoLetivo, Me.idOrganizacao, Me.origemDaAplicacao)
    End Sub
    Private Sub CarregaInstrumentosCriteriosDaTuma(idAno As Integer)
        Me.instrumentosDaTurma = GetCriteriosByAno(dadosCursoTurma.idCurriculo, idAno, dadosCursoTurma.anoLetivo, Me.idOrganizacao, Me.origemDaAplicacao)

    End Sub

    ''' <param name="apenasIntsDoDominio">Indica se a lista de instrumentos deve ser apenas referente ao dominio configurado para o Aluno. </param>
    ''' <returns>A lista dos Instrumentos, da Grelha de avaliação, que devem contar para o cálculo da avaliação </returns>
    Public Function ListaDeInstrumentosQueVaoContar(ByVal apenasIntsDoDominio As Boolean, ByVal idDisciplina As Integer, ByVal idDominio As Integer,
                                                    ByVal idGrupoOpcaoDisciplinar As Integer, ByVal idTipoDisciplina As Integer, ByVal idModulo As Integer) As List(Of String)
        ' True returns every instrument configured in the domain regardless of weight; false
        ' returns positive-weight instruments plus, outside the professional origin, the grid
        ' top-up.
        If apenasIntsDoDominio Then
            Return ListaDeInstrumentosQueVaoContar_ApenasDoDominio(idDisciplina, idDominio, idGrupoOpcaoDisciplinar, idTipoDisciplina, idModulo)
        Else
            Return ListaDeInstrumentosQueVaoContar(idDisciplina, idDominio, idGrupoOpcaoDisciplinar, idTipoDisciplina, idModulo)
        End If
    End Function

    ''' <summary>
    ''' Same dispatch, but both branches return an empty list when data has no value and keep only
    ''' instruments tied to the date's period.
    ''' </summary>
    Public Function ListaDeInstrumentosQueVaoContar(ByVal apenasIntsDoDominio As Boolean, ByVal idDisciplina As Integer, ByVal idDominio As Integer, ByVal idGrupoOpcaoDisciplinar As Integer, ByVal idTipoDisciplina As Integer, ByVal idModulo As Integer, ByVal data As Date?) As List(Of String)
        If apenasIntsDoDominio Then
            Return ListaDeInstrumentosQueVaoContar_ApenasDoDominio(idDisciplina, idDominio, idGrupoOpcaoDisciplinar, idTipoDisciplina, idModulo, data)
        Else
            Return ListaDeInstrumentosQueVaoContar(idDisciplina, idDominio, idGrupoOpcaoDisciplinar, idTipoDisciplina, idModulo, data)
        End If
    End Function

    ''' <param name="idDisciplina">Id da Disciplina</param>
    ''' <param name="idDominio">Id do Domínio</param>
    ''' <returns>A lista dos Instrumentos, da Grelha de avaliação, que devem contar para o cálculo da avaliação</returns>
    Private Function ListaDeInstrumentosQueVaoContar(ByVal idDisciplina As Integer, ByVal idDominio As Integer,
                                                     ByVal idGrupoOpcaoDisciplinar As Integer, ByVal idTipoDisciplina As Integer, ByVal idModulo As Integer) As List(Of String)
        Dim lista As New List(Of String)


        ' A zero discipline or domain id means nothing is selected, so nothing counts.
        If idDominio = 0 OrElse idDisciplina = 0 Then
            Return lista
        End If


        ' Only the first matching domain with a positive overall weight is used; a domain weighted
        ' 0 is treated as not configured.
        Dim dominio = GETConfigDominio(idDisciplina, idDominio, idGrupoOpcaoDisciplinar, idTipoDisciplina, idModulo).
            FirstOrDefault(Function(x) x.Peso > 0)
        If dominio Is Nothing Then Return lista

        ' An instrument counts if any period gives it a positive weight; for example, weights 0, 0
        ' and 20 still include it.
        Dim instrumentosQueContam = dominio.Instrumentos.Where(Function(x) x.Pesos.Any(Function(y) y.Peso > 0))
        For Each ins In instrumentosQueContam
            lista.Add(ins.CodigoIntrumento)

        Next

        'Perguntas ao critérios não contam para o cálculo da MP, logo pode ser definido em que perido contem a pergunta, 
        'mas so é necessarrio um período para avaliar positivamente a pergunta
        If origemDaAplicacao <> AppItem.Profissional_EnsinoContinua Then

            ' If any of the three periods sums below 100 once the remainder is considered, the
            ' unassigned share is open to every grid instrument, so all of them are added.
            Dim existeAlgumInstrumentoDefinido = dominio.SomaPesoPorPeriodoComResto_MenorQue100Percent(1) OrElse
                                                dominio.SomaPesoPorPeriodoComResto_MenorQue100Percent(2) OrElse
                                                dominio.SomaPesoPorPeriodoComResto_MenorQue100Percent(3)

            If existeAlgumInstrumentoDefinido Then

                Dim todosOsInstrumentosDaGrelha = instrumentos.Select(Function(x) x.CodigoInstrumento.ToString).AsEnumerable


                ' Comparison is by string, so grid codes must match the CodigoIntrumento text
                ' exactly to be skipped.
                Dim aInserir = todosOsInstrumentosDaGrelha.Except(lista) 'Excepto os instrumentos que já foram definidos

                lista.AddRange(aInserir)
            End If

        End If


        ' Distinct removes a code that the domain lists more than once.
        Return lista.Distinct.ToList
    End Function

    ''' <param name="idDisciplina">Id da Disciplina</param>
    ''' <param name="idDominio">Id do Domínio</param>
    ''' <param name="data">Instrumento pode contar no dia.</param>
    ''' <returns>A lista dos Instrumentos, da Grelha de avaliação, que devem contar para o cálculo da avaliação</returns>
    Private Function ListaDeInstrumentosQueVaoContar(ByVal idDisciplina As Integer, ByVal idDominio As Integer, ByVal idGrupoOpcaoDisciplinar As Integer, ByVal idTipoDisciplina As Integer, ByVal idModulo As Integer, ByVal data As Date?) As List(Of String)
        Dim lista As New List(Of String)
        ' Without a date no period can be chosen, so nothing counts.
        If Not data.HasValue OrElse idDominio = 0 OrElse idDisciplina = 0 Then Return lista


        Dim dominio = GETConfigDominio(idDisciplina, idDominio, idGrupoOpcaoDisciplinar, idTipoDisciplina, idModulo).
            FirstOrDefault(Function(x) x.Peso > 0)
        If dominio Is Nothing Then Return lista

        ' Period 0 means the date falls outside every period; then only weight entries stored with
        ' Periodo 0 can match.
        Dim periodoNoDia As Integer = DataPeriodoDaData(data)

        ' Keeps instruments active on the date (inclusive bounds, with a missing start or end left
        ' open) that have a positive weight in that same period.
        Dim pesos = dominio.Instrumentos.Where(Function(x)
                                                   If x.DataFim IsNot Nothing AndAlso x.DataFim < data Then Return False
                                                   If x.DataInico IsNot Nothing AndAlso x.DataInico > data Then Return False

                                                   Return x.Pesos.Any(Function(y As PesoIntrumentoPeridoSemestre)
                                                                          Return y.Peso > 0 AndAlso y.Periodo = periodoNoDia
                                                                      End Function)

                                               End Function)

        For Each ins In pesos
            lista.Add(ins.CodigoIntrumento)

        Next


        If origemDaAplicacao <> AppItem.Profissional_EnsinoContinua Then

            ' The top-up is decided for the date's period only, unlike the undated list, which
            ' checks all three.
            If dominio.SomaPesoPorPeriodoComResto(periodoNoDia) < 100 Then 'Todos os Instrumentos que o Dominio tem configurado, e que não tem  0 no período indicado
                Dim todosOsInstrumentosDaGrelha = instrumentos.Select(Function(x) x.CodigoInstrumento.ToString).AsEnumerable
                Dim aInserir = todosOsInstrumentosDaGrelha.Except(lista) 'Excepto os instrumentos que já foram definidos
                lista.AddRange(aInserir)
            End If
        End If

        Return lista.Distinct.ToList
    End Function

    ''' <param name="idDisciplina">Id da Disciplina</param>
    ''' <param name="idDominio">Id do Domínio</param>
    ''' <returns>A lista dos Instrumentos, da Grelha de avaliação, que devem contar para o cálculo da avaliação</returns>
    Public Function ListaDeInstrumentosQueVaoContar_ApenasDoDominio(ByVal idDisciplina As Integer, ByVal idDominio As Integer, ByVal idGrupoOpcaoDisciplinar As Integer, ByVal idTipoDisciplina As Integer, ByVal idModulo As Integer) As List(Of String)
        Dim lista As New List(Of String)()

        If idDominio = 0 OrElse idDisciplina = 0 Then
            Return lista
        End If


        Dim dominio = GETConfigDominio(idDisciplina, idDominio, idGrupoOpcaoDisciplinar, idTipoDisciplina, idModulo).
            FirstOrDefault(Function(x) x.Peso > 0)
        If dominio Is Nothing Then Return lista


        ' Lists every instrument configured in the domain, whatever its weights or dates.
        lista = dominio.Instrumentos.Select(Function(x) x.CodigoIntrumento.ToString).Distinct().ToList

        Return lista
    End Function

    ''' <param name="idDisciplina">Id da Disciplina</param>
    ''' <param name="idDominio">Id do Domínio</param>
    ''' <returns>A lista dos Instrumentos, da Grelha de avaliação, que devem contar para o cálculo da avaliação</returns>
    Public Function ListaDeInstrumentosQueVaoContar_ApenasDoDominio(ByVal idDisciplina As Integer, ByVal idDominio As Integer, ByVal idGrupoOpcaoDisciplinar As Integer, ByVal idTipoDisciplina As Integer, ByVal idModulo As Integer, ByVal data As Date?) As List(Of String)
        Dim lista As New List(Of String)()

        If Not data.HasValue Then Return lista
        ' A zero discipline id is not rejected here; it simply looks up discipline 0.
        If idDominio = 0 Then Return lista


        Dim dominio = GETConfigDominio(idDisciplina, idDominio, idGrupoOpcaoDisciplinar, idTipoDisciplina, idModulo).
        FirstOrDefault(Function(x) x.Peso > 0)
        If dominio Is Nothing Then Return lista

        'Calcula o periodo correspondente à data indicada
        Dim periodoNoDia As Integer = DataPeriodoDaData(data)

        ' Same date filter as the general dated list, but any weight entry for the period
        ' qualifies, even a zero weight.
        Dim pesos = dominio.Instrumentos.Where(Function(x)
                                                   If x.DataFim IsNot Nothing AndAlso x.DataFim < data Then Return False
                                                   If x.DataInico IsNot Nothing AndAlso x.DataInico > data Then Return False

                                                   Return x.Pesos.Any(Function(y As PesoIntrumentoPeridoSemestre)
                                                                          Return y.Periodo = periodoNoDia
                                                                      End Function)

                                               End Function)
        For Each ins In pesos
            lista.Add(ins.CodigoIntrumento)

        Next

        lista = lista.Distinct().ToList

        Return lista
    End Function

    ''' <summary>
    ''' Returns 0 for no date and always 1 for the professional origin; otherwise it returns the
    ''' period whose inclusive start–end range holds the date.
    ''' </summary>
    Private Function DataPeriodoDaData(ByVal data As Date?) As Integer
        Dim periodoNoDia As Integer = 0
        If Not data.HasValue Then Return periodoNoDia

        If origemDaAplicacao = AppItem.Profissional_EnsinoContinua Then
            periodoNoDia = 1
            Return periodoNoDia
        End If
        Dim anoLectivoService As New TalroZo.EnsinoBasico.AnoLectivoService


        ' Period ranges are requested from the service on every call.
        Dim periodosAno = anoLectivoService.DaDatasPeriodosAnoLectivo(Me.anoLetivo, False)

        Dim periodoDados = periodosAno(1)
        Dim periodoDadosDois = periodosAno(2)
        Dim periodoDadosTres = periodosAno(3)
        ' The checks run in order and each can overwrite the previous one, so a date in two ranges
        ' gets the later period; a date only in period 2's range gives 2, and a date in none gives
        ' 0.
        If data >= periodoDados.Item1 AndAlso data <= periodoDados.Item2 Then
            periodoNoDia = 1

        End If

        If data >= periodoDadosDois.Item1 AndAlso data <= periodoDadosDois.Item2 Then
            periodoNoDia = 2

        End If

        If data >= periodoDadosTres.Item1 AndAlso data <= periodoDadosTres.Item2 Then
            periodoNoDia = 3

        End If


        Return periodoNoDia
    End Function

#Region "Busca Dados"

    ''' <summary>
    ''' Organization id passed to GetCriteriosByAno; the constructor assigns it before loading
    ''' criteria.
    ''' </summary>
    Dim idOrganizacao As Integer
    Private Function GETConfigDominio(idDisciplina As Integer, idDominio As Integer, idOpcaoDisciplinar As Integer, idTipoDisciplina As Integer, idModulo As Integer) As IEnumerable(Of DominiosCriteriosAvaliacaoSemestres)

        ' Takes the first of the discipline's rows matching option group, type and module; all
        ' three must match exactly, zeros included.
        Dim disciplina = GETConfigDisciplina(idDisciplina).
            FirstOrDefault(Function(x) x.IDGrupoOpcaoDisciplinar = idOpcaoDisciplinar AndAlso x.IDTipoDisciplina = idTipoDisciplina AndAlso x.IDModulo = idModulo)


        If disciplina Is Nothing Then Return New List(Of DominiosCriteriosAvaliacaoSemestres)
        ' Returned lazily; the list methods take the first domain with positive weight, while
        ' InstrumentoContaParaCalculoCriteriosAvaliacao checks all of them.
        Return disciplina.Dominios.Where(Function(x) x.IDDominio = idDominio)
    End Function
    Private Function GETConfigDisciplina(idDisciplina As Integer) As IEnumerable(Of AnosCriteriosAvaliacaoSemestres)

        ' Caches the Where query itself, so each enumeration re-scans instrumentosDaTurma.
        If instrumentosDaDisciplina.ContainsKey(idDisciplina) = False Then instrumentosDaDisciplina(idDisciplina) = instrumentosDaTurma.Where(Function(x) x.IDDisciplina = idDisciplina)

        Return instrumentosDaDisciplina.Try(idDisciplina, (New List(Of AnosCriteriosAvaliacaoSemestres)))
    End Function
#End Region

#Region "Métodos Publicos"
    Public Function InstrumentoContaParaCalculoCriteriosAvaliacao(ApenasIntrumentosDaGrelha As Boolean, idInstrumentoAVerificar As Integer, idDominio As Integer, idDisciplina As Integer, idGrupoOpcaoDisciplinar As Integer, idTipoDisciplina As Integer, idModulo As Integer, data As Date?) As Boolean

        ' The flag is passed as apenasIntsDoDominio, so true asks only about instruments
        ' configured in the domain.
        Dim listaDeInstrumentosQueVaoContar = Me.ListaDeInstrumentosQueVaoContar(ApenasIntrumentosDaGrelha, idDisciplina, idDominio, idGrupoOpcaoDisciplinar, idTipoDisciplina, idModulo, data)
        ' Codes in the list are strings, so the id is converted before the lookup.
        If listaDeInstrumentosQueVaoContar.Contains(idInstrumentoAVerificar.ToString) Then
            Return True
        End If


        ' This fallback ignores which instrument was asked about; it answers whether the domain
        ' still has unassigned weight in the date's period.
        Dim periodoNoDia As Integer = DataPeriodoDaData(data)
        'Só verifica os instrumentos que foram definidos os periodo ou seja não foram definidos perguntas a todos os periodos 
        Dim dominios = GETConfigDominio(idDisciplina, idDominio, idGrupoOpcaoDisciplinar, idTipoDisciplina, idModulo)

        If origemDaAplicacao = AppItem.Profissional_EnsinoContinua Then
            ' Here the period is always 1, since DataPeriodoDaData returns 1 for this origin
            ' whenever a date is given.
            Return dominios.Any(Function(x) x.RemaningPesoPorPeriodo(periodoNoDia) > 0)
        End If


        Dim instrumentoContaPeriodico As Boolean = False


        ' Period 2 has two remaining-weight slices and period 3 has three; any positive slice in
        ' any matching domain makes the answer True.
        Select Case periodoNoDia


            Case 1
                Return dominios.Any(Function(x) x.RemaningPeriodoUm > 0)
            Case 2
                Return dominios.Any(Function(x) x.RemaningPeriodoDoisUm > 0 OrElse x.RemaningPeriodoDoisDois > 0)
            Case 3
                Return dominios.Any(Function(x) x.RemaningPeriodoTresUm > 0 OrElse x.RemaningPeriodoTresDois > 0 OrElse x.RemaningPeriodoTresTres > 0)

            ' Period 0 (no date, or a date outside all periods) gives False.
            Case Else

                instrumentoContaPeriodico = False
        End Select


        Return instrumentoContaPeriodico
    End Function
#End Region

End Class
End Namespace
