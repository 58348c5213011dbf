' Builds, for one class and teaching type, a set of period dates and publication flags, and then
' answers whether marks, syntheses and intercalary results may be shown for a period or a date.
' The constructor first copies year-wide dates and flags from the academic-year record of the
' matching data layer. It then overrides them from the class's extra data, either as semesters or
' as a classic three-period evaluation config. Every query method reads the shared Conf object:
' with UsaSemestres it searches ConfigSemestres, otherwise it uses the fixed 1P/2P/3P fields. For
' a teaching type other than the three handled, no branch runs and Conf stays Nothing.
Imports i9.Services
Imports TalroZo.Consulta
Imports TalroZo.Semestres
Imports MilaLia.Core.Shared
Imports InovarDal
Imports InovarDal.DataAcessFactorys
Imports InovarDal.IdentOrmModel

Namespace Consulta.Conf
''' <summary>
''' Holds one class's publication configuration; the constructor must fully build Conf before any
''' CanShow or GetMaxDatePeriodo call, since they all dereference it.
''' </summary>
Public Class Turma
    Sub New(ByVal turmaId As Integer, ByVal tipoEnsino As Enumeracoes.TiposEnsino)
        ' Stored because GetMaxDatePeriodo picks its source by teaching type after construction.
        Me._tipoEnsino = tipoEnsino
        Select Case tipoEnsino
            Case Enumeracoes.TiposEnsino.Profissional
                Dim turma As New BriteRix.DAL.Turma(turmaId)
                ' The academic year is looked up by its Ano column using the class's AnoLectivo
                ' value, so dates come from the class's own year.
                Dim anoLectivo As BriteRix.DAL.AnoLectivo = New BriteRix.DAL.AnoLectivo(BriteRix.DAL.AnoLectivo.Columns.Ano, turma.AnoLectivo)
                Me.Conf = New Configuracao
                Me.Conf.Inicio1P = anoLectivo.P1DataInicio
                Me.Conf.Inicio2P = anoLectivo.P2DataInicio
                Me.Conf.Inicio3P = anoLectivo.P3DataInicio
                Me.Conf.Fim1P = anoLectivo.P1DataFim
                Me.Conf.Fim2P = anoLectivo.P2DataFim
                Me.Conf.Fim3P = anoLectivo.P3DataFim
                Me.Conf.PublicarNotas1P = anoLectivo.PublicarNotas1P
                Me.Conf.PublicarNotas2P = anoLectivo.PublicarNotas2P
                Me.Conf.PublicarNotas3P = anoLectivo.PublicarNotas3P
                ' Intercalary flags start as copies of the final-mark flags, so they stay
                ' identical unless the class's AVALIACOES config later replaces them.
                Me.Conf.PublicarNotasIntercalares1P = anoLectivo.PublicarNotas1P
                Me.Conf.PublicarNotasIntercalares2P = anoLectivo.PublicarNotas2P
                Me.Conf.PublicarNotasIntercalares3P = anoLectivo.PublicarNotas3P
                Me.Conf.Periodo = anoLectivo.PeriodoActivo

                ' Reads typed sections, selected by key, from the class's DadosExtra value.
                Dim _dadoSExtraTurmaPTService = New DadosExtraTurmaProfissionalService()

                ' Must run after Conf is created, because when it returns True it has already
                ' written semester dates and mark/synthesis flags into the 1P–3P fields.
                Dim semestres = CheckAndSetConfigSemestres(turma.DadosExtra, turma.AnoLectivo, AppItem.Profissional)
                Me.Conf.UsaSemestres = semestres
                ' Without a SUMARIOS section, MostraSumariosFuturos keeps its default False.
                If _dadoSExtraTurmaPTService.Exists(turma.DadosExtra, IDadosExtraTurmaService.Key.SUMARIOS) Then
                    Dim configSumarios = _dadoSExtraTurmaPTService.Get(Of DataStructRegular.ConfigTurmaSumario)(turma.DadosExtra)
                    Me.Conf.MostraSumariosFuturos = configSumarios.PublicarSumariosFuturos
                End If

                ' Classic path: the class's own evaluation config replaces both the year dates and
                ' every flag, and is kept in _configTurmaProfPeriodos for GetMaxDatePeriodo.
                If semestres = False Then

                    If _dadoSExtraTurmaPTService.Exists(turma.DadosExtra, IDadosExtraTurmaService.Key.AVALIACOES) Then
                        _configTurmaProfPeriodos = _dadoSExtraTurmaPTService.Get(Of DataStructRegular.ConfigTurmaAvaliacao)(turma.DadosExtra)

                        Me.Conf.Inicio1P = _configTurmaProfPeriodos.Inicio1P
                        Me.Conf.Inicio2P = _configTurmaProfPeriodos.Inicio2P
                        Me.Conf.Inicio3P = _configTurmaProfPeriodos.Inicio3P
                        Me.Conf.Fim1P = _configTurmaProfPeriodos.Fim1P
                        Me.Conf.Fim2P = _configTurmaProfPeriodos.Fim2P
                        Me.Conf.Fim3P = _configTurmaProfPeriodos.Fim3P
                        Me.Conf.Intercalar1P = _configTurmaProfPeriodos.Intercalar1P
                        Me.Conf.Intercalar2P = _configTurmaProfPeriodos.Intercalar2P
                        Me.Conf.Intercalar3P = _configTurmaProfPeriodos.Intercalar3P
                        Me.Conf.PublicarNotas1P = _configTurmaProfPeriodos.Publicar1P
                        Me.Conf.PublicarNotas2P = _configTurmaProfPeriodos.Publicar2P
                        Me.Conf.PublicarNotas3P = _configTurmaProfPeriodos.Publicar3P
                        Me.Conf.PublicarNotasIntercalares1P = _configTurmaProfPeriodos.Publicar1PIntercalar
                        Me.Conf.PublicarNotasIntercalares2P = _configTurmaProfPeriodos.Publicar2PIntercalar
                        Me.Conf.PublicarNotasIntercalares3P = _configTurmaProfPeriodos.Publicar3PIntercalar
                        Me.Conf.PublicarSinteses1P = _configTurmaProfPeriodos.PublicarSinteses1P
                        Me.Conf.PublicarSinteses2P = _configTurmaProfPeriodos.PublicarSinteses2P
                        Me.Conf.PublicarSinteses3P = _configTurmaProfPeriodos.PublicarSinteses3P
                        Me.Conf.PublicarSintesesIntercalares1P = _configTurmaProfPeriodos.PublicarSintesesIntercalares1P
                        Me.Conf.PublicarSintesesIntercalares2P = _configTurmaProfPeriodos.PublicarSintesesIntercalares2P
                        Me.Conf.PublicarSintesesIntercalares3P = _configTurmaProfPeriodos.PublicarSintesesIntercalares3P
                    End If

                Else
                    ' Each semester period maps to its ConfigExtra entry with the same IdPeriodo,
                    ' or to Nothing when none exists; the query methods treat a Nothing value as
                    ' not published.
                    Me.Conf.ConfigSemestres = New Dictionary(Of OrganizacaoPeriodo, DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)

                    ' Keys are the period objects from this read, so other methods find entries by
                    ' Id or PeriodoClassico through FirstOrDefault rather than by key lookup.
                    Dim configComplementarProfTurmaPeriodos = _dadoSExtraTurmaPTService.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(turma.DadosExtra)
                    For Each pe In configComplementarProfTurmaPeriodos.Periodos
                        Me.Conf.ConfigSemestres(pe) = configComplementarProfTurmaPeriodos.ConfigExtra.FirstOrDefault(Function(x) x.IdPeriodo = pe.Id)
                    Next
                    ' In semester mode the active period becomes the organisation's active period
                    ' id, replacing the year's PeriodoActivo set above.
                    Me.Conf.Periodo = OrganizacaoFactory.GetIdPeriodoAtivo(configComplementarProfTurmaPeriodos.IdOrganizacao)
                End If


            ' Recurrent classes read no extra data: all mark flags are forced True, synthesis
            ' flags stay False and UsaSemestres stays False.
            Case Enumeracoes.TiposEnsino.Recorrente
                Dim turma As New GalmelioRecorrenteDAL.DAL.Turma(turmaId)
                Dim anoLectivo As GalmelioRecorrenteDAL.DAL.AnoLectivo = New GalmelioRecorrenteDAL.DAL.AnoLectivo(GalmelioRecorrenteDAL.DAL.AnoLectivo.Columns.Ano, turma.AnoLectivo)
                Me.Conf = New Configuracao
                Me.Conf.Inicio1P = anoLectivo.P1DataInicio
                Me.Conf.Inicio2P = anoLectivo.P2DataInicio
                Me.Conf.Inicio3P = anoLectivo.P3DataInicio
                Me.Conf.Fim1P = anoLectivo.P1DataFim
                Me.Conf.Fim2P = anoLectivo.P2DataFim
                Me.Conf.Fim3P = anoLectivo.P3DataFim
                Me.Conf.PublicarNotas1P = True
                Me.Conf.PublicarNotas2P = True
                Me.Conf.PublicarNotas3P = True
                Me.Conf.PublicarNotasIntercalares1P = True
                Me.Conf.PublicarNotasIntercalares2P = True
                Me.Conf.PublicarNotasIntercalares3P = True
                Me.Conf.Periodo = anoLectivo.PeriodoActivo

            ' Regular classes differ from professional ones: their classic config overrides only
            ' flags, never dates, and _configTurmaProfPeriodos is not set.
            Case Enumeracoes.TiposEnsino.Regular
                Dim turma As New GalmelioDal.DALENSINOBASICO.Turma(turmaId)
                Dim anoLectivo As GalmelioDal.DALIDENT.AnoLectivo = New GalmelioDal.DALIDENT.AnoLectivo(GalmelioDal.DALIDENT.AnoLectivo.Columns.Ano, turma.AnoLectivo)
                ' Loads the school configuration row whose Fk_Escola column equals 1, used only
                ' for PDAsPriCicloPorDisciplina.
                Dim cfg As GalmelioDal.DALENSINOBASICO.Configuracao = New GalmelioDal.DALENSINOBASICO.Configuracao(GalmelioDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)
                Me.Conf = New Configuracao
                Me.Conf.Inicio1P = anoLectivo.P1DataInicio
                Me.Conf.Inicio2P = anoLectivo.P2DataInicio
                Me.Conf.Inicio3P = anoLectivo.P3DataInicio
                Me.Conf.Fim1P = anoLectivo.P1DataFim
                Me.Conf.Fim2P = anoLectivo.P2DataFim
                Me.Conf.Fim3P = anoLectivo.P3DataFim
                Me.Conf.PublicarNotas1P = anoLectivo.PublicarNotas1P
                Me.Conf.PublicarNotas2P = anoLectivo.PublicarNotas2P
                Me.Conf.PublicarNotas3P = anoLectivo.PublicarNotas3P
                Me.Conf.PublicarNotasIntercalares1P = anoLectivo.PublicarNotas1P
                Me.Conf.PublicarNotasIntercalares2P = anoLectivo.PublicarNotas2P
                Me.Conf.PublicarNotasIntercalares3P = anoLectivo.PublicarNotas3P

                Me.Conf.PDAsPriCicloPorDisciplina = cfg.PDAsPriCicloPorDisciplina
                Me.Conf.Periodo = anoLectivo.PeriodoActivo

                ' Summaries are read before the semester check here, the reverse of the
                ' professional branch; the result is the same because the two steps write
                ' different fields.
                Dim _dadosExtratTurmaService = New DadosExtraTurmaService()
                If _dadosExtratTurmaService.Exists(turma.DadosExtra, IDadosExtraTurmaService.Key.SUMARIOS) Then
                    Dim configSumarios = _dadosExtratTurmaService.Get(Of DataStructRegular.ConfigTurmaSumario)(turma.DadosExtra)
                    Me.Conf.MostraSumariosFuturos = configSumarios.PublicarSumariosFuturos
                End If

                ' As in the professional branch, a True result means the 1P–3P fields already hold
                ' semester data before ConfigSemestres is filled.
                Dim semestres = CheckAndSetConfigSemestres(turma.DadosExtra, turma.AnoLectivo, AppItem.Regular)
                Me.Conf.UsaSemestres = semestres

                If semestres = False Then
                    If _dadosExtratTurmaService.Exists(turma.DadosExtra, IDadosExtraTurmaService.Key.AVALIACOES) Then
                        Dim configTurma = _dadosExtratTurmaService.Get(Of DataStructRegular.ConfigTurmaAvaliacao)(turma.DadosExtra)
                        Me.Conf.PublicarNotas1P = configTurma.Publicar1P
                        Me.Conf.PublicarNotas2P = configTurma.Publicar2P
                        Me.Conf.PublicarNotas3P = configTurma.Publicar3P
                        Me.Conf.PublicarNotasIntercalares1P = configTurma.Publicar1PIntercalar
                        Me.Conf.PublicarNotasIntercalares2P = configTurma.Publicar2PIntercalar
                        Me.Conf.PublicarNotasIntercalares3P = configTurma.Publicar3PIntercalar
                        Me.Conf.PublicarSinteses1P = configTurma.PublicarSinteses1P
                        Me.Conf.PublicarSinteses2P = configTurma.PublicarSinteses2P
                        Me.Conf.PublicarSinteses3P = configTurma.PublicarSinteses3P
                        Me.Conf.PublicarSintesesIntercalares1P = configTurma.PublicarSintesesIntercalares1P
                        Me.Conf.PublicarSintesesIntercalares2P = configTurma.PublicarSintesesIntercalares2P
                        Me.Conf.PublicarSintesesIntercalares3P = configTurma.PublicarSintesesIntercalares3P
                    End If
                Else
                    Me.Conf.ConfigSemestres = New Dictionary(Of OrganizacaoPeriodo, DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)

                    ' Reads the same SEMESTRES section that CheckAndSetConfigSemestres already
                    ' validated, so IdOrganizacao is positive here.
                    Dim configComplementarProfTurmaPeriodos = _dadosExtratTurmaService.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(turma.DadosExtra)


                    For Each pe In configComplementarProfTurmaPeriodos.Periodos
                        Me.Conf.ConfigSemestres(pe) = configComplementarProfTurmaPeriodos.ConfigExtra.FirstOrDefault(Function(x) x.IdPeriodo = pe.Id)
                    Next
                    ' Replaces the academic year's PeriodoActivo with the organisation's active
                    ' period id.
                    Me.Conf.Periodo = OrganizacaoFactory.GetIdPeriodoAtivo(configComplementarProfTurmaPeriodos.IdOrganizacao)
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Teaching type given to the constructor; only GetMaxDatePeriodo reads it.
    ''' </summary>
    Private _tipoEnsino As Enumeracoes.TiposEnsino
    ''' <summary>
    ''' Set only on the professional classic path when an AVALIACOES section exists; otherwise it
    ''' remains Nothing.
    ''' </summary>
    Private _configTurmaProfPeriodos As DataStructRegular.ConfigTurmaAvaliacao
    ''' <summary>
    ''' Returns True only when the year uses semesters, the class has a SEMESTRES section, and that
    ''' section yields a config with IdOrganizacao above zero. As a side effect it writes Publicar,
    ''' PublicarSinteses, Inicio and Fim into the 1P, 2P or 3P fields for each classic period number
    ''' found. Intercalary flags are never touched. The service comes from DadosExtraTurmaFactory
    ''' for the given app, so it matches the caller's branch.
    ''' </summary>
    Private Function CheckAndSetConfigSemestres(dadosExtraTurma As String, anoLetivo As Integer, app As AppItem) As Boolean
        Dim semestres As OrganizacaoPeriodo
        Dim semestres2 As OrganizacaoPeriodo
        Dim semestres3 As OrganizacaoPeriodo

        ' The year-level setting is checked first; if it is off, the class's semester data is
        ' ignored even when present.
        If Not MomentosAvaliacaoHelper.VerificaConfiguracaoUsaSemestres(anoLetivo) Then Return False

        Dim dadosExtraTurmaService = DadosExtraTurmaFactory.GetService(app)
        If Not dadosExtraTurmaService.Exists(dadosExtraTurma, IDadosExtraTurmaService.Key.SEMESTRES) Then Return False

        Dim configComplementarProfTurmaPeriodos = dadosExtraTurmaService.Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(dadosExtraTurma)
        ' A missing config or an IdOrganizacao of zero or less sends the constructor down the
        ' classic path.
        If configComplementarProfTurmaPeriodos Is Nothing OrElse configComplementarProfTurmaPeriodos.IdOrganizacao <= 0 Then Return False

        Dim semestresConfig = configComplementarProfTurmaPeriodos.ConfigExtra

        ' Find returns the first period in list order whose PeriodoClassico is 1, whether
        ' intercalary or not; if either lookup fails, the year's 1P values are kept.
        semestres = configComplementarProfTurmaPeriodos.Periodos.Find(Function(x) x.PeriodoClassico = 1)
        If semestres IsNot Nothing Then
            Dim p = semestresConfig.Find(Function(x) x.IdPeriodo = semestres.Id)
            If p IsNot Nothing Then
                Me.Conf.PublicarNotas1P = p.Publicar
                Me.Conf.PublicarSinteses1P = p.PublicarSinteses
                Me.Conf.Inicio1P = semestres.Inicio
                Me.Conf.Fim1P = semestres.Fim
            End If
        End If


        ' Same lookup for classic period 2, leaving the year's 2P values when the period or its
        ' config entry is absent.
        semestres2 = configComplementarProfTurmaPeriodos.Periodos.Find(Function(x) x.PeriodoClassico = 2)
        If semestres2 IsNot Nothing Then
            Dim p = semestresConfig.Find(Function(x) x.IdPeriodo = semestres2.Id)
            If p IsNot Nothing Then
                Me.Conf.PublicarNotas2P = p.Publicar
                Me.Conf.PublicarSinteses2P = p.PublicarSinteses
                Me.Conf.Inicio2P = semestres2.Inicio
                Me.Conf.Fim2P = semestres2.Fim
            End If
        End If


        ' Same lookup for classic period 3.
        semestres3 = configComplementarProfTurmaPeriodos.Periodos.Find(Function(x) x.PeriodoClassico = 3)
        If semestres3 IsNot Nothing Then
            Dim p = semestresConfig.Find(Function(x) x.IdPeriodo = semestres3.Id)
            If p IsNot Nothing Then
                Me.Conf.PublicarNotas3P = p.Publicar
                Me.Conf.PublicarSinteses3P = p.PublicarSinteses
                Me.Conf.Inicio3P = semestres3.Inicio
                Me.Conf.Fim3P = semestres3.Fim
            End If
        End If
        ' True even when none of the three classic numbers matched, so semester mode can be active
        ' while the 1P–3P fields still hold year values.
        Return True
    End Function

    ''' <summary>
    ''' Returns the last date covered by the class's periods, taken from the source that matches its
    ''' configuration mode.
    ''' </summary>
    Public Function GetMaxDatePeriodo() As Date
        If Me.Conf.UsaSemestres Then
            ' Takes the latest Fim over all semester periods, intercalary ones included; an empty
            ' Periodos list makes Max throw InvalidOperationException.
            Return Me.Conf.ConfigSemestres.Keys.Max(Function(x) x.Fim)
        Else
            If _tipoEnsino = Enumeracoes.TiposEnsino.Profissional AndAlso _configTurmaProfPeriodos IsNot Nothing Then
                ' Conf.Fim3P was copied from this same value in the constructor, so both branches
                ' agree unless Conf was replaced through its public setter.
                Return _configTurmaProfPeriodos.Fim3P
            Else
                Return Me.Conf.Fim3P
            End If
        End If
    End Function

    ''' <summary>
    ''' Maps a classic period number to its final-mark flag; anything outside 1 to 3, such as 0 or
    ''' 4, returns False.
    ''' </summary>
    Private Function CanShowScoresPeriodos(periodo As Integer) As Boolean
        If periodo = 1 Then
            Return Me.Conf.PublicarNotas1P
        ElseIf periodo = 2 Then
            Return Me.Conf.PublicarNotas2P
        ElseIf periodo = 3 Then
            Return Me.Conf.PublicarNotas3P
        End If
        Return False
    End Function

    ''' <summary>
    ''' In semester mode this matches the first non-intercalary period with the given classic
    ''' number; FirstOrDefault on a dictionary yields a pair with Key Nothing when nothing matches,
    ''' hence the check below.
    ''' </summary>
    Public Function CanShowScoresPeriodoClassico(periodoClassico As Integer) As Boolean
        If Me.Conf.UsaSemestres Then
            Dim x = Me.Conf.ConfigSemestres.FirstOrDefault(Function(s) s.Key.PeriodoClassico = periodoClassico AndAlso Not s.Key.Intercalar)
            If x.Key Is Nothing OrElse x.Value Is Nothing Then Return False
            Return x.Value.Publicar
        End If
        Return CanShowScoresPeriodos(periodoClassico)
    End Function
    ''' <summary>
    ''' The Momento is matched by its Id in semester mode but by its Periodo number (1 to 3) in
    ''' classic mode.
    ''' </summary>
    Public Function CanShowScores(periodo As ConsultasService.Momento) As Boolean
        If Me.Conf.UsaSemestres Then

            Dim x = Me.Conf.ConfigSemestres.FirstOrDefault(Function(s) s.Key.Id = periodo.Id)
            If x.Key Is Nothing OrElse x.Value Is Nothing Then Return False
            Return x.Value.Publicar

        End If
        Return CanShowScoresPeriodos(periodo.Periodo)
    End Function

    ''' <summary>
    ''' The integer means a period Id in semester mode and a period number in classic mode; for
    ''' example, 2 looks for the period whose Id is 2 with semesters, but reads PublicarNotas2P
    ''' without them.
    ''' </summary>
    Public Function CanShowScores(periodo As Integer) As Boolean
        If Me.Conf.UsaSemestres Then
            Dim x = Me.Conf.ConfigSemestres.FirstOrDefault(Function(s) s.Key.Id = periodo)
            If x.Key Is Nothing OrElse x.Value Is Nothing Then Return False
            Return x.Value.Publicar
        End If
        Return CanShowScoresPeriodos(periodo)
    End Function

    ''' <summary>
    ''' Unlike CanShowScoresPeriodoClassico, intercalary periods are not excluded, so the first
    ''' entry in dictionary order with PeriodoClassico 3 decides.
    ''' </summary>
    Public Function CanShowScores3Periodo() As Boolean
        If Me.Conf.UsaSemestres Then
            Dim x = Me.Conf.ConfigSemestres.FirstOrDefault(Function(s) s.Key.PeriodoClassico = 3)
            If x.Key Is Nothing OrElse x.Value Is Nothing Then Return False
            Return x.Value.Publicar
        End If
        Return Me.Conf.PublicarNotas3P
    End Function

    ''' <summary>
    ''' Synthesis counterpart of CanShowScores for a Momento: by Id with semesters, otherwise by
    ''' period number through CanShowSintesesPeriodos.
    ''' </summary>
    Public Function CanShowSinteses(periodo As ConsultasService.Momento) As Boolean
        If Me.Conf.UsaSemestres Then
            Dim x = Me.Conf.ConfigSemestres.FirstOrDefault(Function(s) s.Key.Id = periodo.Id)
            If x.Key Is Nothing OrElse x.Value Is Nothing Then Return False
            Return x.Value.PublicarSinteses
        End If
        Return CanShowSintesesPeriodos(periodo.Periodo)
    End Function

    ''' <summary>
    ''' As with the score overload, the integer is a period Id with semesters and a number from 1 to
    ''' 3 without.
    ''' </summary>
    Public Function CanShowSinteses(periodo As Integer) As Boolean
        If Me.Conf.UsaSemestres Then
            Dim x = Me.Conf.ConfigSemestres.FirstOrDefault(Function(s) s.Key.Id = periodo)
            If x.Key Is Nothing OrElse x.Value Is Nothing Then Return False
            Return x.Value.PublicarSinteses
        End If
        Return CanShowSintesesPeriodos(periodo)
    End Function


    ''' <summary>
    ''' Maps 1 to 3 to the final synthesis flags; any other number returns False.
    ''' </summary>
    Private Function CanShowSintesesPeriodos(periodo As Integer) As Boolean
        If periodo = 1 Then
            Return Me.Conf.PublicarSinteses1P
        ElseIf periodo = 2 Then
            Return Me.Conf.PublicarSinteses2P
        ElseIf periodo = 3 Then
            Return Me.Conf.PublicarSinteses3P
        End If
        Return False
    End Function

    ''' <summary>
    ''' Both syntheses and marks must be published. With semesters, the period's single
    ''' Publicar/PublicarSinteses pair is used, since intercalary ones have no separate flags there.
    ''' </summary>
    Public Function CanShowIntercalarSintesesNotas(periodo As Integer) As Boolean
        If Me.Conf.UsaSemestres Then
            Dim x = Me.Conf.ConfigSemestres.FirstOrDefault(Function(s) s.Key.Id = periodo)
            If x.Key Is Nothing OrElse x.Value Is Nothing Then Return False
            Return x.Value.PublicarSinteses AndAlso x.Value.Publicar
        Else
            If periodo = 1 Then
                Return Me.Conf.PublicarSintesesIntercalares1P AndAlso Me.Conf.PublicarNotasIntercalares1P
            ElseIf periodo = 2 Then
                Return Me.Conf.PublicarSintesesIntercalares2P AndAlso Me.Conf.PublicarNotasIntercalares2P
            ElseIf periodo = 3 Then
                Return Me.Conf.PublicarSintesesIntercalares3P AndAlso Me.Conf.PublicarNotasIntercalares3P
            End If
        End If

        Return False
    End Function


    ''' <summary>
    ''' Blank text, text Date.TryParse cannot read in the current culture, or a year of 1900 or
    ''' earlier all return False; otherwise the Date overload decides.
    ''' </summary>
    Public Function CanShowScores(dataNota As String) As Boolean
        If String.IsNullOrWhiteSpace(dataNota) Then Return False
        Dim d As DateTime
        If Date.TryParse(dataNota, d) AndAlso d.Year > 1900 Then
            Return Me.CanShowScores(d)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Decides by which period window the mark date falls into; dates before the first window count
    ''' as publishable.
    ''' </summary>
    Public Function CanShowScores(dataNota As Date) As Boolean
        Dim b As Boolean
        ' A date whose year is exactly 1900 is rejected before any window is checked.
        If dataNota.Year = 1900 Then
            Return False
        End If
        If Me.Conf.UsaSemestres Then
            ' Only non-intercalary periods with a start year after 1900 form windows.
            Dim listaAux = Me.Conf.ConfigSemestres.Where(Function(sem) Not sem.Key.Intercalar AndAlso sem.Key.Inicio.Year > 1900).ToList()
            If listaAux Is Nothing OrElse Not listaAux.Any() Then Return False

            ' A date before the earliest start, including periods without a config entry, returns
            ' True.
            If dataNota < listaAux.Min(Function(sem) sem.Key.Inicio) Then Return True

            ' Periods without a config entry are dropped here, so their span is absorbed into the
            ' previous period's window.
            Dim list = listaAux.Where(Function(sem) sem.Value IsNot Nothing).OrderBy(Function(s) s.Key.Inicio).ToList()

            If list Is Nothing OrElse Not list.Any() Then Return False

            For Each x In list
                Dim inicioSem = x.Key.Inicio
                Dim fimSem = x.Key.Fim
                ' Each window runs from its start to the next period's start, so a gap after a
                ' period's Fim still counts as that period. Classic period 3 instead ends on
                ' August 31 of its Fim year. A last period that is not number 3 ends at its own
                ' Fim. With periods A, B and C where B has no config, a date between B's and C's
                ' starts is judged by A's Publicar.
                If x.Key.PeriodoClassico = 3 Then
                    fimSem = New Date(x.Key.Fim.Year, 8, 31)
                Else
                    Dim sem_next = list.FirstOrDefault(Function(s) s.Key.Inicio > inicioSem)
                    If sem_next.Key IsNot Nothing Then
                        fimSem = sem_next.Key.Inicio
                    End If
                End If
                ' The end is exclusive, so a date equal to the next period's start belongs to that
                ' next period.
                If dataNota >= inicioSem AndAlso dataNota < fimSem Then
                    Return x.Value.Publicar
                End If
            Next
            ' Dates after every window, or falling where no window covers them, return False in
            ' semester mode.
            Return False
        Else
            ' Classic mode has the same window idea, but the bounds are inclusive and branches are
            ' tested in order. A date exactly on Inicio2P therefore uses PublicarNotas1P, and one
            ' on Inicio3P uses PublicarNotas2P. Dates before Inicio1P or after August 31 of
            ' Fim3P's year return True.
            If dataNota < Me.Conf.Inicio1P Then
                b = True
            ElseIf dataNota >= Me.Conf.Inicio1P AndAlso dataNota <= Me.Conf.Inicio2P Then
                If Me.Conf.PublicarNotas1P Then
                    b = True
                Else
                    b = False
                End If
            ElseIf dataNota >= Me.Conf.Inicio2P AndAlso dataNota <= Me.Conf.Inicio3P Then
                If Me.Conf.PublicarNotas2P Then
                    b = True
                Else
                    b = False
                End If
            ElseIf dataNota >= Me.Conf.Inicio3P AndAlso dataNota <= New Date(Me.Conf.Fim3P.Year, 8, 31) Then
                If Me.Conf.PublicarNotas3P Then
                    b = True
                Else
                    b = False
                End If
            Else
                b = True
            End If
            Return b
        End If

    End Function

    ''' <summary>
    ''' With semesters, intercalary visibility uses the period's ordinary Publicar flag found by Id;
    ''' without them, the separate intercalary mark flags for numbers 1 to 3.
    ''' </summary>
    Public Function CanShowIntercalarScores(periodo As Integer) As Boolean
        If Me.Conf.UsaSemestres Then
            Dim x = Me.Conf.ConfigSemestres.FirstOrDefault(Function(s) s.Key.Id = periodo)
            If x.Key Is Nothing OrElse x.Value Is Nothing Then Return False
            Return x.Value.Publicar
        Else
            If periodo = 1 Then
                Return Me.Conf.PublicarNotasIntercalares1P
            ElseIf periodo = 2 Then
                Return Me.Conf.PublicarNotasIntercalares2P
            ElseIf periodo = 3 Then
                Return Me.Conf.PublicarNotasIntercalares3P
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same pattern for intercalary syntheses: PublicarSinteses by period Id with semesters,
    ''' otherwise the intercalary synthesis flags, and False for other numbers.
    ''' </summary>
    Public Function CanShowSintesesIntercalares(periodo As Integer) As Boolean
        If Me.Conf.UsaSemestres Then
            Dim x = Me.Conf.ConfigSemestres.FirstOrDefault(Function(s) s.Key.Id = periodo)
            If x.Key Is Nothing OrElse x.Value Is Nothing Then Return False
            Return x.Value.PublicarSinteses
        Else
            If periodo = 1 Then
                Return Me.Conf.PublicarSintesesIntercalares1P
            ElseIf periodo = 2 Then
                Return Me.Conf.PublicarSintesesIntercalares2P
            ElseIf periodo = 3 Then
                Return Me.Conf.PublicarSintesesIntercalares3P
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Built by the constructor and publicly settable; all query methods read it directly with no
    ''' null check.
    ''' </summary>
    Public Property Conf As Configuracao

    ''' <summary>
    ''' Plain holder of resolved dates and flags. Intercalar1P–3P are filled only on the
    ''' professional classic path and no method in this class reads them.
    ''' </summary>
    Public Class Configuracao
        Public Property Inicio1P As Date
        Public Property Inicio2P As Date
        Public Property Inicio3P As Date
        Public Property Intercalar1P As Date
        Public Property Intercalar2P As Date
        Public Property Intercalar3P As Date
        Public Property Fim1P As Date
        Public Property Fim2P As Date
        Public Property Fim3P As Date
        Public Property PublicarNotas1P As Boolean
        Public Property PublicarNotas2P As Boolean
        Public Property PublicarNotas3P As Boolean
        Public Property PublicarNotasIntercalares1P As Boolean
        Public Property PublicarNotasIntercalares2P As Boolean
        Public Property PublicarNotasIntercalares3P As Boolean
        Public Property PublicarSinteses1P As Boolean
        Public Property PublicarSinteses2P As Boolean
        Public Property PublicarSinteses3P As Boolean
        Public Property PublicarSintesesIntercalares1P As Boolean
        Public Property PublicarSintesesIntercalares2P As Boolean
        Public Property PublicarSintesesIntercalares3P As Boolean
        ''' <summary>
        ''' Filled only when UsaSemestres is True and Nothing otherwise, which is why every method
        ''' tests UsaSemestres before touching it.
        ''' </summary>
        Public Property ConfigSemestres As Dictionary(Of OrganizacaoPeriodo, DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)
        ''' <summary>
        ''' Active period: the academic year's PeriodoActivo, or the organisation's active period id
        ''' in semester mode.
        ''' </summary>
        Public Property Periodo As Integer
        ''' <summary>
        ''' Set only for Regular classes, from the school configuration row.
        ''' </summary>
        Public Property PDAsPriCicloPorDisciplina As Boolean
        ''' <summary>
        ''' Result of CheckAndSetConfigSemestres; decides for every query whether ConfigSemestres or
        ''' the 1P–3P fields are used.
        ''' </summary>
        Public Property UsaSemestres As Boolean
        Public Property MostraSumariosFuturos As Boolean
    End Class


End Class
End Namespace
