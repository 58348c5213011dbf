' Builds ordered lists of OrganizacaoPeriodo entries for one idTurma and answers questions about
' them: the active entry, date ranges, positions and whether entries are locked. The data comes
' either from a stored ConfigTurmaAvaliacaoSemestres or from the fixed three-period
' ConfigTurmaAvaliacao. The outer helper's constructor picks the source. It can create and persist
' a missing configurable config, or build an in-memory one from the three classic periods, so that
' later methods can all read configSemestre. Instance methods wrap the results in Momento objects
' and keep each kind in a private field after the first call. The nested MomentoWithAtivo
' factories either call the helper or read the classic config directly, and return the entries,
' the active one, the per-period extras and two flags together.
Option Strict On

Imports InovarDal
Imports InovarDal.DataAcessFactorys
Imports InovarDal.DataStructRegular
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.Semestres
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports galnevex.Services
Imports galnevex.Services.Extensions

Namespace Semestres

    ''' <summary>
    ''' Bound to one idTurma and AppItem at construction. Results are kept after the first call and
    ''' never cleared, so a new instance is needed to see later config changes.
    ''' </summary>
    Public Class MomentosDeAvaliacaoHelper

        ''' <summary>
        ''' Used by GaranteConfig and by the classic branches that re-read ConfigTurmaAvaliacao, so
        ''' the constructor sets it before anything else.
        ''' </summary>
        Private myIdTurma As Int32
        Private app As AppItem
        ''' <summary>
        ''' Read only by the classic branch of GetMomentoAtivo and by
        ''' GetOrganizacaoPeriodoFromPeriodos. The default 0 matches none of the periods 1 to 3.
        ''' </summary>
        Private periodoAtivoRegular As Integer
        ''' <summary>
        ''' Set once in the constructor. It chooses between configSemestre.Periods and a fresh read
        ''' of ConfigTurmaAvaliacao in GetMomentoAtivo and GetAllMomentosParaMenu.
        ''' </summary>
        Public Property TurmaUsaSemestres As Boolean
        ''' <summary>
        ''' Holds the stored config, the one GaranteConfig saved and reloaded, or an in-memory one
        ''' with IdOrganizacao -999999. It stays Nothing only when criaClassicaSeNaoSemestres is
        ''' False and no stored config exists, and most instance methods dereference it.
        ''' </summary>
        Public Property configSemestre As ConfigTurmaAvaliacaoSemestres
        ''' <summary>
        ''' True only for a loaded config whose IdOrganizacao is neither 0 nor -999999. The
        ''' in-memory classic config therefore leaves it False.
        ''' </summary>
        Public Property HasConfig As Boolean

        Public Enum MomentoParaMenu
            Momento1 = 1
            Momento2 = 2
            Momento3 = 3
            Momento4 = 4
        End Enum

        ''' <summary>
        ''' Pairs an entry list with the per-period extra settings. Both start as empty lists, and
        ''' every builder in this file replaces them.
        ''' </summary>
        Public Class Momento

            Public Sub New()

            End Sub

            Public Property momentos As New List(Of OrganizacaoPeriodo)
            Public Property configExtra As New List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)

            ''' <summary>
            ''' Returns the first extra whose IdPeriodo matches. Returns Nothing when there is no
            ''' match or when configExtra has been set to Nothing.
            ''' </summary>
            Public Function GetConfigExtraPeriodo(idPeriodo As Int32) As ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos
                If configExtra IsNot Nothing Then
                    Return configExtra.Find(Function(x) x.IdPeriodo = idPeriodo)
                Else
                    Return Nothing
                End If

            End Function

        End Class


        ''' <summary>
        ''' Adds the active entry and two flags. IsSemestres tells callers whether momentos came
        ''' from the configurable organization (True) or from the three classic periods (False).
        ''' </summary>
        Public Class MomentoWithAtivo
            Inherits Momento
            Public Property MomentoAtivo As OrganizacaoPeriodo
            Public Property IsSemestres As Boolean
            Public Property UsaPropostas As Boolean
            Public Sub New()

            End Sub


            ''' <summary>
            ''' Gets the active classic period number from AnoLetivoService for the app, then uses
            ''' the overload below.
            ''' </summary>
            Public Shared Function CreateFromSemestresOrClassica(idTurma As Int32, app As AppItem, anoLetivo As Int32) As MomentoWithAtivo
                Dim periodoClassicoAtivo As Int32 = GetIdPeriodoAtivo(app)
                Return CreateFromSemestresOrClassica(idTurma, app, anoLetivo, periodoClassicoAtivo)
            End Function

            ''' <summary>
            ''' Two checks must both pass before the configurable path is used: the ano-letivo-level
            ''' check, then the helper's own HasConfig. Failing either gives the classic result. On
            ''' the configurable path periodoClassicoAtivo is not used.
            ''' </summary>
            Public Shared Function CreateFromSemestresOrClassica(idTurma As Int32, app As AppItem, anoLetivo As Int32, periodoClassicoAtivo As Int32) As MomentoWithAtivo
                Dim temConfig As Boolean = MomentosAvaliacaoHelper.VerificaConfiguracaoUsaSemestres(anoLetivo)
                If Not temConfig Then
                    Return CreateFromClassica(idTurma, app, periodoClassicoAtivo)
                End If

                ' The helper is built with the classic fallback enabled, but that fallback leaves
                ' HasConfig False, so the Else branch is still taken when no real config exists.
                Dim helper As New MomentosDeAvaliacaoHelper(idTurma, app)
                If helper.HasConfig Then

                    ' These entries exclude intercalar ones and are sorted by Inicio. The list
                    ' object is the one cached inside the helper.
                    Dim m As Momento = helper.GetAllMomentosParaMenu()
                    Dim oList As List(Of OrganizacaoPeriodo) = m.momentos
                    Dim configExtraList As List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos) = m.configExtra
                    ' MomentoAtivo comes from the organization's own active entry through
                    ' GetMomentoAtivo, not from periodoClassicoAtivo.
                    Return New MomentoWithAtivo With {
                        .momentos = oList,
                        .MomentoAtivo = helper.GetMomentoAtivo(),
                        .configExtra = configExtraList,
                        .IsSemestres = True,
                        .UsaPropostas = helper.configSemestre.UsaProposta
                    }
                Else
                    Return CreateFromClassica(idTurma, app, periodoClassicoAtivo)
                End If
            End Function

            ''' <summary>
            ''' Builds entries with Id 1, 2 and 3 from the classic start and end dates. Each extra
            ''' carries only IdPeriodo and a possible block date, so Bloquear and the Publicar flags
            ''' keep their defaults here, unlike the extras the constructor builds.
            ''' </summary>
            Private Shared Function CreateFromClassica(idTurma As Int32, app As AppItem, periodoClassicoAtivo As Int32) As MomentoWithAtivo
                Dim cfgClassica As ConfigTurmaAvaliacao = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacao)(idTurma)
                Dim oList As New List(Of OrganizacaoPeriodo)
                oList.Add(GetMomentoFromPeriodoClassico(1, cfgClassica.Inicio1P, cfgClassica.Fim1P))
                oList.Add(GetMomentoFromPeriodoClassico(2, cfgClassica.Inicio2P, cfgClassica.Fim2P))
                oList.Add(GetMomentoFromPeriodoClassico(3, cfgClassica.Inicio3P, cfgClassica.Fim3P))

                ' The returned dictionary is keyed by period number. A period without a key leaves
                ' BloquearPropostasData unset.
                Dim bloqueios = New TurmaServiceNovoLayout().DaDatasBloqueamentoPropostasAvaliacao(idTurma)
                Dim configExtraList As New List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)
                For i = 1 To 3
                    Dim cPeriodo As New ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos With {
                        .IdPeriodo = i
                    }
                    If bloqueios.ContainsKey(i) Then
                        cPeriodo.BloquearPropostasData = bloqueios(i)
                    End If
                    configExtraList.Add(cPeriodo)
                Next

                ' Id equals the period number, so an active value of 2 selects the second entry. A
                ' value outside 1 to 3, such as 0, leaves MomentoAtivo Nothing.
                Dim ativo = oList.Find(Function(x) x.Id = periodoClassicoAtivo)
                Return New MomentoWithAtivo With {
                .momentos = oList,
                .MomentoAtivo = ativo,
                .configExtra = configExtraList,
                .IsSemestres = False,
                .UsaPropostas = cfgClassica.UsaProposta
                }
            End Function

            ''' <summary>
            ''' Sets both Id and PeriodoClassico to the period number, so lookups by Id work on
            ''' classic lists. For example, 2 gives DesignacaoCurta "2º P", and the long names come
            ''' from the ToStringPeriodo extensions with the intercalar flag.
            ''' </summary>
            Private Shared Function GetMomentoFromPeriodoClassico(periodoClassico As Int32, inicio As DateTime, fim As DateTime, Optional isIntercalar As Boolean = False) As OrganizacaoPeriodo
                Dim ativo As New OrganizacaoPeriodo With {
                    .PeriodoClassico = periodoClassico,
                    .Id = periodoClassico,
                    .Designacao = periodoClassico.ToStringPeriodo(isIntercalar),
                    .DesignacaoCurta = periodoClassico & "º P",
                    .DesignacaoExtensaIntercalar =
                    periodoClassico.ToStringPeriodoExtenso(isIntercalar),
                    .Inicio = inicio,
                    .Fim = fim,
                    .Intercalar = isIntercalar
                }
                Return ativo
            End Function

            ''' <summary>
            ''' Builds a classic list from caller-supplied ranges, with Ids 1, 2 and 3 in that
            ''' order.
            ''' </summary>
            Public Shared Function GetMomentosFromPeriodosClassicos(
                                            inicioP1 As DateTime, fimP1 As DateTime,
                                            inicioP2 As DateTime, fimP2 As DateTime,
                                            inicioP3 As DateTime, fimP3 As DateTime
                                            ) As List(Of OrganizacaoPeriodo)
                Dim oList As New List(Of OrganizacaoPeriodo)
                oList.Add(GetMomentoFromPeriodoClassico(1, inicioP1, fimP1))
                oList.Add(GetMomentoFromPeriodoClassico(2, inicioP2, fimP2))
                oList.Add(GetMomentoFromPeriodoClassico(3, inicioP3, fimP3))
                Return oList
            End Function

            ''' <summary>
            ''' Uses the non-intercalar naming.
            ''' </summary>
            Public Shared Function GetMomentosFromPeriodosClassicosSimples(periodos As List(Of Int32)) As List(Of OrganizacaoPeriodo)
                Return GetMomentosFromPeriodosClassicosSimples(periodos, False)
            End Function

            ''' <summary>
            ''' Both dates of each entry are set to Date.Now at call time, so only the Id and the
            ''' designations carry meaning. For example, {1, 3} gives two entries with Ids 1 and 3.
            ''' </summary>
            Public Shared Function GetMomentosFromPeriodosClassicosSimples(periodos As List(Of Int32), intercalar As Boolean) As List(Of OrganizacaoPeriodo)
                Return periodos.Select(Function(x) GetMomentoFromPeriodoClassico(x, Date.Now, Date.Now, intercalar)).ToList
            End Function

            ''' <summary>
            ''' For callers that have already decided whether semestres apply. It skips the
            ''' ano-letivo check of the other overload.
            ''' </summary>
            Public Shared Function CreateFromSemestresOrClassica(idTurma As Int32, app As AppItem, usaSemestres As Boolean, comIntercalares As Boolean) As MomentoWithAtivo
                Dim periodoClassicoAtivo As Integer = GetIdPeriodoAtivo(app)
                Return CreateFromSemestresOrClassica(idTurma, app, usaSemestres, comIntercalares, periodoClassicoAtivo)
            End Function

            ''' <summary>
            ''' When comIntercalares is True, the intercalar entries are appended after the base
            ''' entries rather than merged into them by date. The returned configExtra is the
            ''' config's own list.
            ''' </summary>
            Public Shared Function CreateFromSemestresOrClassica(idTurma As Int32, app As AppItem, usaSemestres As Boolean, comIntercalares As Boolean, periodoClassicoAtivo As Integer) As MomentoWithAtivo

                If Not usaSemestres Then
                    Return CreateFromClassica(idTurma, app, periodoClassicoAtivo)
                Else
                    Dim helper As New MomentosDeAvaliacaoHelper(idTurma, app)
                    If helper.HasConfig Then
                        Dim m As Momento = helper.GetAllMomentosParaMenu()
                        Dim oMomentos As List(Of OrganizacaoPeriodo) = m.momentos
                        Dim confs = m.configExtra
                        If comIntercalares Then
                            Dim periodosIntercalares As Momento = helper.GetAllMomentosIntercalarParaMenu()
                            If periodosIntercalares IsNot Nothing Then
                                If periodosIntercalares.momentos IsNot Nothing Then
                                    ' oMomentos is the list cached in the local helper's
                                    ' myAllMomento, so AddRange extends that list in place. The
                                    ' helper is not used again after this method returns.
                                    oMomentos.AddRange(periodosIntercalares.momentos)
                                End If
                                periodosIntercalares.momentos.OrderBy(Function(x) x.Fim)
                            End If
                        End If
                        Return New MomentoWithAtivo With {
                            .momentos = oMomentos,
                            .MomentoAtivo = helper.GetMomentoAtivo(),
                            .configExtra = confs,
                            .IsSemestres = True,
                            .UsaPropostas = helper.configSemestre.UsaProposta
                        }
                    Else
                        Return CreateFromClassica(idTurma, app, periodoClassicoAtivo)
                    End If
                End If
            End Function

            ''' <summary>
            ''' Gets the active classic period number the same way as the classic overloads above.
            ''' </summary>
            Public Shared Function CreateFromPeriodosIntercalares(idTurma As Int32, app As AppItem) As MomentoWithAtivo
                Dim periodoClassicoAtivo As Int32 = GetIdPeriodoAtivo(app)
                Return CreateFromPeriodosIntercalares(idTurma, app, periodoClassicoAtivo)
            End Function

            ''' <summary>
            ''' Each entry's Inicio and Fim are both set to the single Intercalar date of its
            ''' period, with Intercalar set to True. Block dates come from the intercalar-specific
            ''' service call.
            ''' </summary>
            Public Shared Function CreateFromPeriodosIntercalares(idTurma As Int32, app As AppItem, periodoClassicoAtivo As Int32) As MomentoWithAtivo
                Dim cfgClassica As ConfigTurmaAvaliacao = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacao)(idTurma)
                Dim oList As New List(Of OrganizacaoPeriodo)
                oList.Add(GetMomentoFromPeriodoClassico(1, cfgClassica.Intercalar1P, cfgClassica.Intercalar1P, True))
                oList.Add(GetMomentoFromPeriodoClassico(2, cfgClassica.Intercalar2P, cfgClassica.Intercalar2P, True))
                oList.Add(GetMomentoFromPeriodoClassico(3, cfgClassica.Intercalar3P, cfgClassica.Intercalar3P, True))

                Dim bloqueios = New TurmaServiceNovoLayout().DaDatasBloqueamentoPropostasAvaliacaoIntercalar(idTurma)
                Dim configExtraList As New List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)
                For i = 1 To 3
                    Dim cPeriodo As New ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos With {
                        .IdPeriodo = i
                    }
                    If bloqueios.ContainsKey(i) Then
                        cPeriodo.BloquearPropostasData = bloqueios(i)
                    End If
                    configExtraList.Add(cPeriodo)
                Next

                ' As in CreateFromClassica, an active number outside 1 to 3 gives a Nothing
                ' MomentoAtivo.
                Dim ativo = oList.Find(Function(x) x.Id = periodoClassicoAtivo)
                Return New MomentoWithAtivo With {
                .momentos = oList,
                .MomentoAtivo = ativo,
                .configExtra = configExtraList,
                .IsSemestres = False,
                .UsaPropostas = cfgClassica.UsaProposta
                }
            End Function

            ''' <summary>
            ''' Shared lookup of the active classic period number, used by all overloads that do not
            ''' receive one.
            ''' </summary>
            Protected Shared Function GetIdPeriodoAtivo(app As AppItem) As Int32
                Return GLOBAL_.AnoLetivoService.GetPeriodoAtivo(app)
            End Function

        End Class


        ''' <summary>
        ''' Uses EnsinoRegular, enables the classic fallback and leaves periodoAtivoRegular at 0.
        ''' The classic branch of GetMomentoAtivo then returns an empty OrganizacaoPeriodo.
        ''' </summary>
        Public Sub New(idTurma As Int32)
            Me.New(idTurma, AppItem.EnsinoRegular, True)
        End Sub

        ''' <summary>
        ''' Lets the classic branch of GetMomentoAtivo and GetAllMomentosParaMenu mark
        ''' periodoAtivoRegular as Ativo.
        ''' </summary>
        Public Sub New(idTurma As Integer, periodoAtivoRegular As Integer)
            Me.New(idTurma, AppItem.EnsinoRegular, True, periodoAtivoRegular)
        End Sub

        Public Sub New(idTurma As Int32, app As AppItem)
            Me.New(idTurma, app, True)
        End Sub


        ''' <summary>
        ''' The order matters. The semestres check comes first. A stored config is loaded, and
        ''' GaranteConfig may create one. Only if HasConfig is still False, and the flag allows it,
        ''' is an in-memory config built from the three classic periods.
        ''' </summary>
        Public Sub New(idTurma As Int32, app As AppItem, criaClassicaSeNaoSemestres As Boolean, Optional periodoAtivoRegular As Integer = 0)
            myIdTurma = idTurma
            TurmaUsaSemestres = MomentosAvaliacaoHelper.VerificaConfiguracaoUsaSemestresByTurmaId(idTurma, app)
            Me.app = app
            Me.periodoAtivoRegular = periodoAtivoRegular
            If TurmaUsaSemestres Then
                configSemestre = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)
                ' IsIn treats both 0 and the -999999 value assigned below as "no organization".
                HasConfig = configSemestre IsNot Nothing AndAlso Not configSemestre.IdOrganizacao.IsIn(0, -999999)
                If Not HasConfig Then
                    GaranteConfig(app)
                End If
            End If

            ' This also runs when TurmaUsaSemestres is True but GaranteConfig found nothing.
            ' TurmaUsaSemestres stays True then, so GetMomentoAtivo queries OrganizacaoFactory
            ' with -999999.
            If criaClassicaSeNaoSemestres AndAlso Not HasConfig Then
                configSemestre = New ConfigTurmaAvaliacaoSemestres
                configSemestre.IdOrganizacao = -999999
                configSemestre.Periodos = New List(Of OrganizacaoPeriodo)
                configSemestre.ConfigExtra = New List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)

                Dim cfgClassica As ConfigTurmaAvaliacao = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacao)(idTurma)

                ' One dictionary is fetched and shared by the three extras built below.
                Dim bloqueios = New TurmaServiceNovoLayout().DaDatasBloqueamentoPropostasAvaliacao(idTurma)
                configSemestre.Periodos.Add(GetMomentoFromPeriodoClassico(1, cfgClassica.Inicio1P, cfgClassica.Fim1P))
                configSemestre.Periodos.Add(GetMomentoFromPeriodoClassico(2, cfgClassica.Inicio2P, cfgClassica.Fim2P))
                configSemestre.Periodos.Add(GetMomentoFromPeriodoClassico(3, cfgClassica.Inicio3P, cfgClassica.Fim3P))

                ' Extras use IdPeriodo 1 to 3, matching the Ids of the entries just added, and
                ' copy the Bloquear and Publicar flags from the classic config.
                configSemestre.ConfigExtra.Add(GetConfigExtraFromPeriodos(1, cfgClassica.Bloquear1P, cfgClassica.BloquearSinteses1P, cfgClassica.Publicar1P, cfgClassica.PublicarSinteses1P, bloqueios))
                configSemestre.ConfigExtra.Add(GetConfigExtraFromPeriodos(2, cfgClassica.Bloquear2P, cfgClassica.BloquearSinteses2P, cfgClassica.Publicar2P, cfgClassica.PublicarSinteses2P, bloqueios))
                configSemestre.ConfigExtra.Add(GetConfigExtraFromPeriodos(3, cfgClassica.Bloquear3P, cfgClassica.BloquearSinteses3P, cfgClassica.Publicar3P, cfgClassica.PublicarSinteses3P, bloqueios))
            End If
        End Sub

        ''' <summary>
        ''' Unlike the shared version, Designacao is the short "nº P" form and
        ''' DesignacaoExtensaIntercalar is not set.
        ''' </summary>
        Private Function GetMomentoFromPeriodoClassico(periodoClassico As Int32, inicio As DateTime, fim As DateTime, Optional isIntercalar As Boolean = False) As OrganizacaoPeriodo
            Dim ativo As New OrganizacaoPeriodo With {
                .PeriodoClassico = periodoClassico,
                .Id = periodoClassico,
                .Designacao = periodoClassico & "º P",
                .DesignacaoCurta = periodoClassico & "º P",
                .Inicio = inicio,
                .Fim = fim,
                .Intercalar = isIntercalar
            }
            Return ativo
        End Function

        ''' <summary>
        ''' BloquearPropostasData becomes Nothing when the dictionary has no key for idPeriodo.
        ''' </summary>
        Private Function GetConfigExtraFromPeriodos(idPeriodo As Int32, bloquearProposta As Boolean, bloquearSinteses As Boolean, publicar As Boolean, publicarSinteses As Boolean, datas As Dictionary(Of Int32, Date?)) As ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos
            Dim b As New ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos With {
                .IdPeriodo = idPeriodo,
                .Bloquear = bloquearProposta,
                .BloquearSinteses = bloquearSinteses,
                .Publicar = publicar,
                .PublicarSinteses = publicarSinteses,
                .BloquearPropostasData = If(datas.ContainsKey(idPeriodo), datas(idPeriodo), Nothing)
            }
            Return b
        End Function

        ''' <summary>
        ''' Finds the ano letivo through a different service per app. It takes the first Disponivel
        ''' organization for that year and persists a new config with that organization's periods
        ''' and empty extras. Then it reloads configSemestre and recomputes HasConfig from storage.
        ''' </summary>
        Private Sub GaranteConfig(app As AppItem)
            ' Leaves configSemestre and HasConfig unchanged when the turma does not use semestres.
            If Not TurmaUsaSemestres Then Exit Sub
            Dim anoLetivo As Integer = 0
            If app = AppItem.EnsinoRegular Then
                anoLetivo = New EnsinoBasico.TurmaService().Get_AnoLectivo(myIdTurma).Ano
            Else
                anoLetivo = New BriteRix.DAL.TurmaWebService().GetAnoLetivoTurma(myIdTurma)
            End If

            Dim s As IDadosExtraTurmaService = DadosExtraTurmaFactory.GetService(app)
            Dim l = TalroZo.PeriodosConfiguraveis.PeriodosLetivosConfiguraveisService.GetByAnoLetivo(anoLetivo)
            ' The first Disponivel entry in the order the service returns them. With none
            ' available, nothing is saved and the reload below decides HasConfig.
            Dim organizacao = l.FirstOrDefault(Function(x) x.Disponivel)
            If organizacao IsNot Nothing Then
                Dim localConfig As New ConfigTurmaAvaliacaoSemestres
                localConfig.IdOrganizacao = organizacao.Id
                localConfig.Periodos = TalroZo.PeriodosConfiguraveis.PeriodosLetivosConfiguraveisService.GetById(localConfig.IdOrganizacao, True).Periodos
                localConfig.ConfigExtra = New List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)

                s.Set(Of ConfigTurmaAvaliacaoSemestres)(myIdTurma, localConfig, "", "")
            End If

            ' Reloads instead of using localConfig, so HasConfig reflects what storage actually
            ' holds.
            configSemestre = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(myIdTurma)
            HasConfig = configSemestre IsNot Nothing AndAlso Not configSemestre.IdOrganizacao.IsIn(0, -999999)
        End Sub

        ''' <summary>
        ''' Requires configSemestre to be set.
        ''' </summary>
        Public Function UsaPropostas() As Boolean
            Return configSemestre.UsaProposta
        End Function

        ''' <summary>
        ''' Returns -999999 for the in-memory classic config.
        ''' </summary>
        Public Function GetIdOrganizacao() As Int32
            Return configSemestre.IdOrganizacao
        End Function

        ''' <summary>
        ''' The configurable branch asks OrganizacaoFactory for the active Id and passes it to
        ''' SetAndGetAtivo. The classic branch re-reads ConfigTurmaAvaliacao on every call and
        ''' builds the entry for periodoAtivoRegular. Any value other than 1 to 3 gives a new empty
        ''' OrganizacaoPeriodo, not Nothing.
        ''' </summary>
        Public Function GetMomentoAtivo() As OrganizacaoPeriodo
            If TurmaUsaSemestres Then
                Return configSemestre.SetAndGetAtivo(OrganizacaoFactory.GetIdPeriodoAtivo(configSemestre.IdOrganizacao))
            Else
                Dim cfgClassica As ConfigTurmaAvaliacao = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacao)(myIdTurma)
                If periodoAtivoRegular = 1 Then
                    Return GetOrganizacaoPeriodoFromPeriodos(1, cfgClassica.Inicio1P, cfgClassica.Fim1P)
                ElseIf periodoAtivoRegular = 2 Then
                    Return GetOrganizacaoPeriodoFromPeriodos(2, cfgClassica.Inicio2P, cfgClassica.Fim2P)
                ElseIf periodoAtivoRegular = 3 Then
                    Return GetOrganizacaoPeriodoFromPeriodos(3, cfgClassica.Inicio3P, cfgClassica.Fim3P)
                Else
                    Return New OrganizacaoPeriodo()
                End If
            End If
        End Function

        ''' <summary>
        ''' Ativo is True only when periodo equals periodoAtivoRegular. Id and PeriodoClassico both
        ''' equal the period number, and Base is always True here.
        ''' </summary>
        Private Function GetOrganizacaoPeriodoFromPeriodos(periodo As Integer, inicio As Date, fim As Date) As OrganizacaoPeriodo
            Return New OrganizacaoPeriodo With {
                .Ativo = periodo = periodoAtivoRegular,
                .Base = True,
                .Id = periodo,
                .PeriodoClassico = periodo,
                .Designacao = periodo.ToStringPeriodoExtenso(False),
                .DesignacaoCurta = periodo.ToStringPeriodoReduzido(False),
                .Inicio = inicio,
                .Fim = fim
            }
        End Function

        ''' <summary>
        ''' Earliest Inicio of the non-intercalar entries. Enumerable.Min throws
        ''' InvalidOperationException on an empty list.
        ''' </summary>
        Public Function GetInicio() As DateTime
            Dim l = GetAllMomentosParaMenu.momentos
            Return l.Min(Function(x) x.Inicio)
        End Function

        ''' <summary>
        ''' Latest Fim of the same entries, with the same empty-list rule.
        ''' </summary>
        Public Function GetFim() As DateTime
            Dim l = GetAllMomentosParaMenu.momentos
            Return l.Max(Function(x) x.Fim)
        End Function

        ''' <summary>
        ''' Sorts the non-intercalar entries by Inicio. With more than three, it keeps the first
        ''' three unless the active entry is last, in which case it drops only the first. For
        ''' example, A,B,C,D with D active gives B,C,D, and with B active gives A,B,C. With five
        ''' entries and the last one active, four remain.
        ''' </summary>
        Public Function Get3MomentosParaMenu() As Momento
            If my3Momento IsNot Nothing Then Return my3Momento

            Dim ativo = configSemestre.SetAndGetAtivo(OrganizacaoFactory.GetIdPeriodoAtivo(configSemestre.IdOrganizacao))
            Dim l = configSemestre.Periodos.Where(Function(x) Not x.Intercalar).OrderBy(Function(x) x.Inicio).ToList()
            Dim l2 As List(Of OrganizacaoPeriodo) = New List(Of OrganizacaoPeriodo)

            If l.Count > 3 Then
                ' ativo must not be Nothing when more than three entries exist.
                If ativo.Id = l.Last.Id Then
                    l.Remove(l.FirstOrDefault)
                    l2 = l
                Else
                    l2 = l.Take(3).ToList()
                End If
            Else
                l2 = l
            End If
            my3Momento = New Momento With {
            .momentos = l2,
            .configExtra = configSemestre.ConfigExtra
        }
            Return my3Momento
        End Function

        ''' <summary>
        ''' Lists intercalar entries grouped by their base entry, with bases in Inicio order and
        ''' each group in Fim order, then applies the same trim-to-three rule as
        ''' Get3MomentosParaMenu. The ativo argument only matters on the first call, because the
        ''' result is kept.
        ''' </summary>
        Public Function Get3MomentosIntercalarParaMenu(ativo As OrganizacaoPeriodo) As Momento
            If my3MomentoIntercalar IsNot Nothing Then Return my3MomentoIntercalar

            Dim l As New List(Of OrganizacaoPeriodo)
            For Each p In configSemestre.Periodos.Where(Function(x) Not x.Intercalar).OrderBy(Function(x) x.Inicio)
                Dim periodoBase = p.Id
                Dim nome = p.Designacao
                Dim nomeCurto = p.DesignacaoCurta
                Dim c As Integer = 1
                ' Matches each intercalar entry to its base through IdOrganizacaoPeriodoBase.
                For Each pa In configSemestre.Periodos.Where(Function(x) x.Intercalar And x.IdOrganizacaoPeriodoBase = periodoBase).OrderBy(Function(x) x.Fim)
                    ' Skipped entries do not use up a number, so numbering stays 1, 2, … within
                    ' each base.
                    If pa.Fim.Year = 1900 Then Continue For
                    ' Renames the shared config entries in place. For example, nome "1º P" and c =
                    ' 2 give "1º P (2.ª Intercalar)", "1º P (2.ª I)" and "2.º intercalar do 1º p".
                    pa.Designacao = nome & " (" & c & ".ª Intercalar)"
                    pa.DesignacaoCurta = nomeCurto & " (" & c & ".ª I)"
                    pa.DesignacaoExtensaIntercalarCurta = nome & " (" & c & ".ª I)"
                    pa.DesignacaoExtensaIntercalar = c & ".º intercalar do " & nome.ToLower
                    l.Add(pa)
                    c = c + 1
                Next
            Next

            Dim l2 As List(Of OrganizacaoPeriodo) = New List(Of OrganizacaoPeriodo)
            If l.Count > 3 Then
                If ativo.Id = l.Last.Id Then
                    l.Remove(l.FirstOrDefault)
                    l2 = l
                Else
                    l2 = l.Take(3).ToList()
                End If
            Else
                l2 = l
            End If

            my3MomentoIntercalar = New Momento With {
            .momentos = l2,
            .configExtra = configSemestre.ConfigExtra
        }

            Return my3MomentoIntercalar
        End Function

        ''' <summary>
        ''' The configurable branch takes the non-intercalar config entries. The classic branch
        ''' rebuilds three entries from ConfigTurmaAvaliacao even when the in-memory config exists.
        ''' Both are sorted by Inicio and kept for later calls.
        ''' </summary>
        Public Function GetAllMomentosParaMenu() As Momento
            If myAllMomento IsNot Nothing Then Return myAllMomento

            Dim l As New List(Of OrganizacaoPeriodo)
            If TurmaUsaSemestres Then
                l = configSemestre.Periodos.Where(Function(x) Not x.Intercalar).ToList()
            Else
                Dim cfgClassica As ConfigTurmaAvaliacao = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacao)(myIdTurma)
                l.Add(GetOrganizacaoPeriodoFromPeriodos(1, cfgClassica.Inicio1P, cfgClassica.Fim1P))
                l.Add(GetOrganizacaoPeriodoFromPeriodos(2, cfgClassica.Inicio2P, cfgClassica.Fim2P))
                l.Add(GetOrganizacaoPeriodoFromPeriodos(3, cfgClassica.Inicio3P, cfgClassica.Fim3P))
            End If

            myAllMomento = New Momento With {
                .momentos = l.OrderBy(Function(x) x.Inicio).ToList,
                .configExtra = configSemestre.ConfigExtra
}
            Return myAllMomento
        End Function

        ''' <summary>
        ''' Same grouping and renaming as Get3MomentosIntercalarParaMenu, but without the
        ''' three-entry limit. It also gives each intercalar entry its base entry's Inicio.
        ''' </summary>
        Public Function GetAllMomentosIntercalarParaMenu() As Momento
            If myAllMomentoIntercalar IsNot Nothing Then Return myAllMomentoIntercalar

            Dim l As New List(Of OrganizacaoPeriodo)
            For Each p In configSemestre.Periodos.Where(Function(x) Not x.Intercalar).OrderBy(Function(x) x.Inicio)
                Dim periodoBase = p.Id
                Dim nome = p.Designacao
                Dim nomeCurto = p.DesignacaoCurta

                Dim c As Integer = 1
                For Each pa In configSemestre.Periodos.Where(Function(x) x.Intercalar And x.IdOrganizacaoPeriodoBase = periodoBase).OrderBy(Function(x) x.Fim)
                    If pa.Fim.Year = 1900 Then Continue For
                    pa.Designacao = nome & " (" & c & ".ª Intercalar)"
                    pa.DesignacaoCurta = nomeCurto & " (" & c & ".ª I)"
                    pa.DesignacaoExtensaIntercalarCurta = nome & " (" & c & ".ª I)"
                    pa.DesignacaoExtensaIntercalar = c & ".º intercalar do " & nome.ToLower
                    ' This changes the shared config objects, so any later method on this helper
                    ' that reads configSemestre.Periodos sees the new Inicio.
                    pa.Inicio = p.Inicio
                    l.Add(pa)
                    c = c + 1
                Next
            Next

            ' Entries with Fim in year 1900 were already skipped in the loop, so this removes none
            ' of them.
            l.RemoveAll(Function(x) x.Fim.Year = 1900)

            myAllMomentoIntercalar = New Momento With {
                .momentos = l,
                .configExtra = configSemestre.ConfigExtra
}
            Return myAllMomentoIntercalar
        End Function

        ''' <summary>
        ''' Result fields, each filled on the first call of its getter and never reset.
        ''' </summary>
        Private my3Momento As Momento
        Private myAllMomento As Momento
        Private myAllMomentoEIntercalares As Momento
        Private my3MomentoIntercalar As Momento
        Private myAllMomentoIntercalar As Momento

        ''' <summary>
        ''' All config entries, intercalar included, sorted by Fim with Id breaking ties. Entries
        ''' whose Fim is in year 1900 are dropped. Designations are whatever the entries hold at
        ''' that moment.
        ''' </summary>
        Public Function GetAllMomentosEIntercalaresParaMenu() As Momento

            If myAllMomentoEIntercalares IsNot Nothing Then Return myAllMomentoEIntercalares

            Dim l As List(Of OrganizacaoPeriodo) = configSemestre.Periodos.OrderBy(Function(x) x.Fim).ThenBy(Function(x) x.Id).ToList
            l.RemoveAll(Function(x) x.Fim.Year = 1900)
            myAllMomentoEIntercalares = New Momento With {
                .momentos = l,
                .configExtra = configSemestre.ConfigExtra
            }
            Return myAllMomentoEIntercalares
        End Function

        ''' <summary>
        ''' Returns the config's own list, not a copy.
        ''' </summary>
        Public Function GetConfigExtra() As List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)
            Return configSemestre.ConfigExtra
        End Function

        ''' <summary>
        ''' First extra with a matching IdPeriodo, or Nothing.
        ''' </summary>
        Public Function GetConfigExtra(idPeriodo As Int32) As ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos
            Dim l As List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos) = GetConfigExtra()
            If l IsNot Nothing Then
                Return l.Find(Function(x) x.IdPeriodo = idPeriodo)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Keeps only the intercalar entries whose base is idPeriodo before sorting them.
        ''' </summary>
        Public Shared Function MomentosIntercalaresSorter(idPeriodo As Int32, periodos As List(Of OrganizacaoPeriodo)) As List(Of OrganizacaoPeriodo)
            Dim lNInterc As List(Of OrganizacaoPeriodo) = periodos.FindAll(Function(x) x.IdOrganizacaoPeriodoBase = idPeriodo AndAlso x.Intercalar)
            Return MomentosIntercalaresSorter(lNInterc)
        End Function

        ''' <summary>
        ''' Intercalar entries with Fim in year 1900 go last, ordered by Id. All other entries come
        ''' first, ordered by Fim then Id. For example, X (Fim year 1900, Id 5), Y (Fim later) and Z
        ''' (Fim earlier) give Z, Y, X.
        ''' </summary>
        Public Shared Function MomentosIntercalaresSorter(periodos As List(Of OrganizacaoPeriodo)) As List(Of OrganizacaoPeriodo)
            Dim orderedMIntercalares As IOrderedEnumerable(Of OrganizacaoPeriodo) = periodos.FindAll(Function(x) x.Fim.Year = 1900 And x.Intercalar).OrderBy(Function(x) x.Id)
            Dim orderedMPeriodosEAbertos As IOrderedEnumerable(Of OrganizacaoPeriodo) = periodos.Except(orderedMIntercalares).OrderBy(Function(x) x.Fim)
            Dim lFinal As List(Of OrganizacaoPeriodo) = orderedMPeriodosEAbertos.ThenBy(Function(x) x.Id).ToList()
            lFinal.AddRange(orderedMIntercalares)
            Return lFinal
        End Function

        ''' <summary>
        ''' Uses the current active entry, which is recomputed on each call.
        ''' </summary>
        Public Function GetInicioMomentoAtivoFimProximo() As Tuple(Of DateTime, DateTime)
            Return GetInicioMomentoAtivoFimProximo(GetMomentoAtivo)
        End Function

        ''' <summary>
        ''' Passes all config entries, intercalar included, to the shared version in
        ''' MomentosAvaliacaoHelper.
        ''' </summary>
        Public Function GetInicioMomentoAtivoFimProximo(momentoAtivo As OrganizacaoPeriodo) As Tuple(Of DateTime, DateTime)
            Return MomentosAvaliacaoHelper.GetInicioMomentoAtivoFimProximo(momentoAtivo, configSemestre.Periodos)
        End Function

        ''' <summary>
        ''' Uses the earliest dated non-intercalar entry as the lower bound. With none, Id 0 matches
        ''' nothing and inicio stays DateTime.MinValue.
        ''' </summary>
        Public Function GetDatasMinMaxInicioProximoPeriodo(idMaxPeriodo As Integer) As Tuple(Of DateTime, DateTime)
            Dim l = configSemestre.Periodos.Where(Function(x) Not x.Intercalar AndAlso x.Inicio.Year > 1900).OrderBy(Function(x) x.Inicio).ToList()
            Dim primPeriodo = l.FirstOrDefault
            Return GetDatasMinMaxInicioProximoPeriodo(l, If(primPeriodo Is Nothing, 0, primPeriodo.Id), idMaxPeriodo)
        End Function

        Public Function GetDatasMinMaxInicioProximoPeriodo(idMinPeriodo As Integer, idMaxPeriodo As Integer) As Tuple(Of DateTime, DateTime)
            Return GetDatasMinMaxInicioProximoPeriodo(configSemestre.Periodos, idMinPeriodo, idMaxPeriodo)
        End Function

        ''' <summary>
        ''' inicio is the Inicio of idMinPeriodo. fim is one day before the next entry's Inicio
        ''' after idMaxPeriodo, or day 31 of month 8 in idMaxPeriodo's Fim year when no entry
        ''' follows. An Id that is not found leaves its bound at DateTime.MinValue.
        ''' </summary>
        Public Shared Function GetDatasMinMaxInicioProximoPeriodo(periodos As IEnumerable(Of OrganizacaoPeriodo), idMinPeriodo As Integer, idMaxPeriodo As Integer) As Tuple(Of DateTime, DateTime)

            Dim inicio As Date = DateTime.MinValue
            Dim fim As Date = DateTime.MinValue
            ' With no entries, both bounds are DateTime.MinValue.
            If Not periodos.HasItems Then Return New Tuple(Of Date, Date)(inicio, fim)
            ' Only dated non-intercalar entries take part, sorted by Inicio so that Find below
            ' returns the next entry.
            Dim l = periodos.Where(Function(x) Not x.Intercalar AndAlso x.Inicio.Year > 1900).OrderBy(Function(x) x.Inicio).ToList()
            Dim pMin = l.Find(Function(x) x.Id = idMinPeriodo)
            If pMin IsNot Nothing Then
                inicio = pMin.Inicio
            End If
            Dim pProximo = l.Find(Function(x) x.Id = idMaxPeriodo)
            If pProximo IsNot Nothing Then
                ' Because the list is in Inicio order, the first match is the entry right after
                ' idMaxPeriodo. If it starts on day D, fim is D minus one day.
                Dim pNext = l.Find(Function(x) x.Inicio > pProximo.Inicio)
                If pNext IsNot Nothing Then
                    fim = pNext.Inicio.AddDays(-1)
                Else
                    fim = New Date(pProximo.Fim.Year, 8, 31)
                End If
            End If
            Return New Tuple(Of Date, Date)(inicio, fim)
        End Function

        ''' <summary>
        ''' Same bounds rule as GetDatasMinMaxInicioProximoPeriodo, except that fim is
        ''' idMaxPeriodo's own Fim, or MinValue when it is not found.
        ''' </summary>
        Public Shared Function GetDatasMinMax(periodos As IEnumerable(Of OrganizacaoPeriodo), idMinPeriodo As Integer, idMaxPeriodo As Integer) As Tuple(Of DateTime, DateTime)

            Dim inicio As Date = DateTime.MinValue
            Dim fim As Date = DateTime.MinValue
            If Not periodos.HasItems Then Return New Tuple(Of Date, Date)(inicio, fim)
            Dim l = periodos.Where(Function(x) Not x.Intercalar AndAlso x.Inicio.Year > 1900).OrderBy(Function(x) x.Inicio).ToList()
            Dim pMin = l.Find(Function(x) x.Id = idMinPeriodo)
            If pMin IsNot Nothing Then
                inicio = pMin.Inicio
            End If
            Dim pProximo = l.Find(Function(x) x.Id = idMaxPeriodo)
            If pProximo IsNot Nothing Then
                fim = pProximo.Fim
            Else
                fim = DateTime.MinValue
            End If
            Return New Tuple(Of Date, Date)(inicio, fim)

        End Function

        ''' <summary>
        ''' Returns the 1-based position of idMomento in the Inicio-ordered non-intercalar list.
        ''' With three entries, the second entry's Id gives 2, and an Id not in the list gives 4,
        ''' the count plus one.
        ''' </summary>
        Public Function GetNumOrdemParaCriterios(idMomento As Int32) As Int32
            Dim res As Int32 = 1
            For Each m In GetAllMomentosParaMenu.momentos
                If m.Id = idMomento Then Return res
                res = res + 1
            Next
            Return res
        End Function

        ''' <summary>
        ''' Includes intercalar entries and ignores those whose Inicio is in year 1900. Returns
        ''' Nothing when none remain.
        ''' </summary>
        Public Function GetPrimeiroMomento() As OrganizacaoPeriodo
            Return configSemestre.Periodos.Where(Function(x) x.Inicio.Year > 1900).OrderBy(Function(x) x.Inicio).FirstOrDefault()
        End Function

        ''' <summary>
        ''' Calls GetMomentoAtivo each time, so the classic branch re-reads ConfigTurmaAvaliacao on
        ''' every check.
        ''' </summary>
        Public Function IsMomentoAtivo(m As OrganizacaoPeriodo) As Boolean
            Return m.Id = GetMomentoAtivo.Id
        End Function

        Public Function SintesesBloqueadas(periodo As Int32, periodoAtivo As Int32) As Boolean
            Return AvaliacoesOuSintesesBloqueadas(periodo, periodoAtivo, True)
        End Function

        Public Function AvaliacoesBloqueadas(periodo As Int32, periodoAtivo As Int32) As Boolean
            Return AvaliacoesOuSintesesBloqueadas(periodo, periodoAtivo, False)
        End Function

        ''' <summary>
        ''' An intercalar entry is locked unless periodoAtivo is its base Id. A base entry is locked
        ''' unless it is periodoAtivo. Otherwise the matching extra's flag decides, and no extra
        ''' means unlocked. periodo must be an Id in configSemestre.Periodos, because p is
        ''' dereferenced. For example, intercalar 7 with base 2 and periodoAtivo 2 is locked only if
        ''' the extra for 7 says so.
        ''' </summary>
        Private Function AvaliacoesOuSintesesBloqueadas(periodo As Int32, periodoAtivo As Int32, sinteses As Boolean) As Boolean
            Dim p = configSemestre.Periodos.FirstOrDefault(Function(x) x.Id = periodo)
            If p.Intercalar AndAlso periodoAtivo <> p.IdOrganizacaoPeriodoBase Then
                Return True
            ElseIf Not p.Intercalar AndAlso periodoAtivo <> periodo Then
                Return True
            Else
                Dim c = GetConfigExtra(periodo)
                Return If(c Is Nothing, False, If(sinteses, c.BloquearSinteses, c.Bloquear))
            End If
        End Function


    End Class

End Namespace
