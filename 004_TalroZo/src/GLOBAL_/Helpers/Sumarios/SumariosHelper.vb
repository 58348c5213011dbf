' Decides whether a teacher may write or save a lesson summary, and with which permissions.
' DaSumarioDoHorario starts from a schedule entry and ValidaGravacaoDeSumario from an existing
' summary. Both turn the teaching modality into an AppItem and run CorreValidacoesComuns, which
' checks the IP range unless restrictions are ignored and then checks for an absence. On any error
' both return a result with all four flags False. Otherwise DaValidador picks one ISumariosHelper
' from the summary's support, role, application and modality, and that helper gives the final
' answer using the limits stored here by the constructor.
Imports MilaLia.Avaliacoes.Model
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.PresencasProfessor

Namespace GLOBAL_.Helpers.Sumarios
    ''' <summary>
    ''' Holds configuration only. Each validation call builds a fresh PresencaService and a fresh
    ''' specialized validator, so apart from these properties nothing carries from one call to the
    ''' next.
    ''' </summary>
    Public Class SumariosHelper

#Region " Properties auxiliares "

        ''' <summary>
        ''' Passed only to SumariosAulasArtisticoHelper and SumariosAulasAlunosHelper.
        ''' </summary>
        Public Property PontualidadeSumarioPermitida As Boolean
        ''' <summary>
        ''' Goes to those two lesson validators and to SumariosApoiosAlunosHelper.
        ''' </summary>
        Public Property VeSeAlunoJaTemSumario As Boolean

        ''' <summary>
        ''' These two limits feed only SumariosApoiosAlunosHelper and SumariosCargosHelper.
        ''' </summary>
        Public Property NumeroMaximoDiasParaFazerSumarioNaoLetivo As Integer
        Public Property NumeroMaximoMinutosParaFazerSumarioNaoLetivo As Integer

        ''' <summary>
        ''' The year and its 1P/3P bounds are passed to every validator DaValidador can build.
        ''' AnoLectivo also scopes the class query in VerificaProfessorDCPodeAlterarSumarios.
        ''' </summary>
        Public Property AnoLectivo As Integer
        Public Property DataInicio_1P As DateTime
        Public Property DataFim_3P As DateTime

        ''' <summary>
        ''' When True, CorreValidacoesComuns skips the IP range check but still runs the absence
        ''' check. The flag is also handed to every validator.
        ''' </summary>
        Public Property IgnorarRestricoesEscritaSumario As Boolean

#End Region ' Properties auxiliares

#Region " Professor "

        ''' <summary>
        ''' The helper's own teacher key goes to the validators. CorreValidacoesComuns instead
        ''' checks the FK_Professor taken from the schedule entry or summary being validated.
        ''' </summary>
        Public Property FK_Professor As Integer

        ''' <summary>
        ''' The Profissional day and minute limits and the IP flag reach only
        ''' SumariosApoiosProfissionalHelper. Ordinary Profissional lessons get
        ''' ProfissionalSumariosPorHoraInicioFim and ProfessorDCPodeAlterarSumarios instead.
        ''' </summary>
        Public Property ProfissionalNumeroMaximoMinutosParaFazerSumario As Integer
        Public Property ProfissionalNumeroMaximoDiasParaFazerSumario As Integer
        Public Property ProfissionalUsarGamaIPs As Boolean
        Public Property ProfissionalSumariosDCPodeMexer As Boolean
        ''' <summary>
        ''' Marked obsolete with the error flag set to True, so any code that reads or writes this
        ''' property fails to compile. The constructor therefore does not take it.
        ''' </summary>
        <Obsolete("Esta configuração passou para as turmas do profissional", True)>
        Public Property ProfissionalSumariosPeloHorario As Boolean
        Public Property ProfissionalSumariosPorHoraInicioFim As Boolean

        ''' <summary>
        ''' Computed once in the constructor. Changing ProfissionalSumariosDCPodeMexer, AnoLectivo
        ''' or FK_Professor through their setters later does not refresh it.
        ''' </summary>
        Private ProfessorDCPodeAlterarSumarios As Boolean


        ''' <summary>
        ''' These settings feed SumariosAulasRecorrenteHelper for summaries that are neither support
        ''' nor role summaries.
        ''' </summary>
        Public Property RecorrenteNumeroMaximoMinutosParaFazerSumario As Integer
        Public Property RecorrenteNumeroMaximoDiasParaFazerSumario As Integer
        Public Property RecorrenteUsarGamaIPs As Boolean
        Public Property RecorrenteSumariosPeloHorario As Boolean
        Public Property RecorrenteSumariosPorHoraInicioFim As Boolean

        ''' <summary>
        ''' No constructor parameter sets this, so it stays False unless a caller assigns it before
        ''' the EFA branch of DaValidador runs.
        ''' </summary>
        Public Property EFAUsarGamaIPs As Boolean
        ''' <summary>
        ''' Forwarded only to the Recorrente and EFA validators.
        ''' </summary>
        Public Property IsProfessor As Boolean

#End Region ' Professor

        ''' <summary>
        ''' Copies each argument into its property. The one derived value is
        ''' ProfessorDCPodeAlterarSumarios, which may call the class service.
        ''' </summary>
        Sub New(
               FK_Professor As Integer,
               AnoLectivo As Integer, DataInicio1P As Date, DataFim3P As Date,
               PontualidadeSumarioPermitida As Boolean, VeSeAlunoJaTemSumario As Boolean,
               IgnorarRestricoesEscritaSumario As Boolean,
               NumeroMaximoDiasParaFazerSumarioNaoLetivo As Integer, NumeroMaximoMinutosParaFazerSumarioNaoLetivo As Integer,
               ProfissionalNumeroMaximoDiasParaFazerSumario As Integer, ProfissionalNumeroMaximoMinutosParaFazerSumario As Integer,
               ProfissionalUsarGamaIPs As Boolean, ProfissionalSumariosDCPodeMexer As Boolean,
               ProfissionalSumariosPorHoraInicioFim As Boolean,
               RecorrenteNumeroMaximoDiasParaFazerSumario As Integer,
               RecorrenteUsarGamaIPs As Boolean, RecorrenteSumariosPeloHorario As Boolean,
               RecorrenteSumariosPorHoraInicioFim As Boolean, isProfessor As Boolean)

            Me.FK_Professor = FK_Professor
            Me.AnoLectivo = AnoLectivo
            Me.DataInicio_1P = DataInicio1P
            Me.DataFim_3P = DataFim3P

            Me.PontualidadeSumarioPermitida = PontualidadeSumarioPermitida
            Me.VeSeAlunoJaTemSumario = VeSeAlunoJaTemSumario

            Me.IgnorarRestricoesEscritaSumario = IgnorarRestricoesEscritaSumario

            Me.NumeroMaximoDiasParaFazerSumarioNaoLetivo = NumeroMaximoDiasParaFazerSumarioNaoLetivo
            Me.NumeroMaximoMinutosParaFazerSumarioNaoLetivo = NumeroMaximoMinutosParaFazerSumarioNaoLetivo

            Me.ProfissionalNumeroMaximoMinutosParaFazerSumario = ProfissionalNumeroMaximoMinutosParaFazerSumario
            Me.ProfissionalNumeroMaximoDiasParaFazerSumario = ProfissionalNumeroMaximoDiasParaFazerSumario
            Me.ProfissionalUsarGamaIPs = ProfissionalUsarGamaIPs
            Me.ProfissionalSumariosDCPodeMexer = ProfissionalSumariosDCPodeMexer
            ' Must stay after FK_Professor, AnoLectivo and ProfissionalSumariosDCPodeMexer are
            ' assigned, because VerificaProfessorDCPodeAlterarSumarios reads all three. Moved
            ' earlier, it would see 0 and False and always yield False.
            Me.ProfessorDCPodeAlterarSumarios = VerificaProfessorDCPodeAlterarSumarios()
            Me.ProfissionalSumariosPorHoraInicioFim = ProfissionalSumariosPorHoraInicioFim

            Me.RecorrenteNumeroMaximoDiasParaFazerSumario = RecorrenteNumeroMaximoDiasParaFazerSumario
            Me.RecorrenteUsarGamaIPs = RecorrenteUsarGamaIPs
            Me.RecorrenteSumariosPeloHorario = RecorrenteSumariosPeloHorario
            Me.RecorrenteSumariosPorHoraInicioFim = RecorrenteSumariosPorHoraInicioFim

            Me.IsProfessor = isProfessor

        End Sub

        ''' <summary>
        ''' Escreve sumário para turma de docente titular
        ''' </summary>
        ''' <param name="horario"></param>
        ''' <param name="IP"></param>
        ''' <param name="dataInicio1P_Turma">Tem de ser passado via parametro pq mesmo à quarta-feira maior parte dos sumarios são para turmas que tem aulas à segunda/terça</param>
        ''' <param name="dataFim3P_Turma"> </param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DaSumarioDoHorario(horario As DTOHorarioDocenteConjunto,
                                          IP As String,
                                          fkEscola As Integer,
                                          Optional dataInicio1P_Turma As Date? = Nothing,
                                          Optional dataFim3P_Turma As Date? = Nothing) As DTOSumariosComValidacao

            ' Profissional, Recorrente and EFA map to their own AppItem, and every other modality
            ' counts as EnsinoBasicoSecundario. This value drives only the IP and absence checks;
            ' DaValidador below receives horario.AplicacaoOrigem instead.
            Dim theAppOrigem As AppItem

            If horario.ModalidadeDeEnsino = ModalidadeDeEnsino.Profissional Then
                theAppOrigem = AppItem.Profissional
            ElseIf horario.ModalidadeDeEnsino = ModalidadeDeEnsino.Recorrente Then
                theAppOrigem = AppItem.Recorrente
            ElseIf horario.ModalidadeDeEnsino = ModalidadeDeEnsino.EFA Then
                theAppOrigem = AppItem.EFA
            Else
                theAppOrigem = AppItem.EnsinoBasicoSecundario
            End If

            ' The common checks come first, so an invalid IP or an absence stops here before any
            ' validator is built.
            Dim erros = CorreValidacoesComuns(horario.Dia, horario.HoraInicio, horario.HoraTermo,
                                              horario.FK_Professor, horario.FK_Turma, horario.FK_Disciplina,
                                              horario.FK_GrupoOpcaoDisciplinar, horario.FK_TipoDisciplina, horario.NumeroTurno,
                                              horario.GrupoApoio, horario.FK_ActividadeNaoLectiva,
                                              IP, fkEscola,
                                              theAppOrigem)

            ' Any error yields a new result with all four permission flags False and the messages
            ' attached.
            If erros.HasItems() Then
                Dim theret = New DTOSumariosComValidacao
                theret.GuardaValidacaoSumario(False, False, False, False, erros)

                Return theret
            End If

            ' EApoio and ECargo come from the schedule entry. The period dates are forwarded
            ' unchanged and may be Nothing when the caller omits them.
            Dim validador = DaValidador(horario.EApoio(), horario.ECargo(), horario.ModalidadeDeEnsino, horario.AplicacaoOrigem, fkEscola, IP, dataInicio1P_Turma, dataFim3P_Turma, horario.FK_Turma, horario.FK_HorarioAlunosDisciplinaProfessor)

            Return validador.ValidaEscritaDeSumario(horario)

        End Function

        ''' <summary>
        ''' Faz validação de sumários de turmas normais e de cargos
        ''' </summary>
        ''' <param name="sumarioAValidar"></param>
        ''' <param name="IP"></param>
        ''' <param name="dataInicio1P_Turma">Tem de ser passado via parametro pq mesmo à quarta-feira maior parte dos sumarios são para turmas que tem aulas à segunda/terça</param>
        ''' <param name="dataFim3P_Turma"> </param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ValidaGravacaoDeSumario(sumarioAValidar As DTOSumariosComValidacao,
                                               IP As String,
                                               fkEscola As Integer,
                                               Optional dataInicio1P_Turma As Date? = Nothing,
                                               Optional dataFim3P_Turma As Date? = Nothing) As DTOSumariosComValidacao

            ' A missing summary gets a new result object instead of Nothing, refusing editing and
            ' absence marking with one message.
            If IsNothing(sumarioAValidar) Then

                Dim theret = New DTOSumariosComValidacao
                theret.PodeEditar = False
                theret.PodeMarcarFaltas = False
                theret.Erros = {"Sumário inválido!"}.ToList()

                Return theret
            End If

            ' Resets to all permissions granted and no errors before checking, so flags left from
            ' an earlier validation of the same object do not survive. The failure path below
            ' overwrites them.
            sumarioAValidar.GuardaValidacaoSumario(True, True, True, True, New List(Of String))

            Dim theAppOrigem As AppItem

            ' Same mapping as in DaSumarioDoHorario, here read from TipoDeEnsino.
            If sumarioAValidar.TipoDeEnsino = ModalidadeDeEnsino.Profissional Then
                theAppOrigem = AppItem.Profissional
            ElseIf sumarioAValidar.TipoDeEnsino = ModalidadeDeEnsino.Recorrente Then
                theAppOrigem = AppItem.Recorrente
            ElseIf sumarioAValidar.TipoDeEnsino = ModalidadeDeEnsino.EFA Then
                theAppOrigem = AppItem.EFA
            Else
                theAppOrigem = AppItem.EnsinoBasicoSecundario
            End If

            ' The summary date takes the place of the schedule day, and Grupo takes the place of
            ' the support group.
            Dim erros = CorreValidacoesComuns(sumarioAValidar.DataSumario, sumarioAValidar.HoraInicio, sumarioAValidar.HoraTermo, sumarioAValidar.FK_Professor, sumarioAValidar.FK_Turma,
                                              sumarioAValidar.FK_Disciplina,
                                              sumarioAValidar.FK_GrupoOpcaoDisciplinar, sumarioAValidar.FK_TipoDisciplina,
                                              sumarioAValidar.NumeroTurno, sumarioAValidar.Grupo,
                                              sumarioAValidar.FK_ActividadeNaoLectiva, IP, fkEscola, theAppOrigem)

            ' The errors are stored on the caller's own object, and that same instance is
            ' returned.
            If erros.HasItems() Then
                sumarioAValidar.GuardaValidacaoSumario(False, False, False, False, erros)

                Return sumarioAValidar
            End If

            ' Validator choice uses the summary's Aplicacao and IdAlunosDisciplinaProfessor, the
            ' counterparts of the schedule fields used in DaSumarioDoHorario.
            Dim validador = DaValidador(sumarioAValidar.EApoio(), sumarioAValidar.ECargo(), sumarioAValidar.TipoDeEnsino, sumarioAValidar.Aplicacao, fkEscola, IP, dataInicio1P_Turma, dataFim3P_Turma, sumarioAValidar.FK_Turma, sumarioAValidar.IdAlunosDisciplinaProfessor)

            Return validador.ValidaGravacaoDeSumario(sumarioAValidar)

        End Function

        ''' <summary>
        ''' Returns at most one message: the IP failure if any, otherwise the absence failure,
        ''' otherwise an empty list that callers read as success. Example: an IP outside the range
        ''' returns its message at once, and the absence check is never made.
        ''' </summary>
        Private Function CorreValidacoesComuns(Dia As DateTime, HoraInicio As String, HoraTermo As String, FK_Professor As Integer, FK_Turma As Integer, FK_Disciplina As Integer,
                                              FK_GrupoOpcaoDisciplinar As Integer, FK_TipoDisciplina As Integer, NumeroTurno As Integer, GrupoApoio As String,
                                              FK_ActividadeNaoLectiva As Integer,
                                              IP As String, FK_Escola As Integer,
                                              AplicacaoOrigem As AppItem) As IEnumerable(Of String)

            Dim serviceProfessorHorario = New PresencaService

            If Not IgnorarRestricoesEscritaSumario Then
                'Depois de se validar a aplicação em que é que se está, então falta ver se o professor pode escrever o sumário, ou seja estar dentro da gama de IPs:
                Dim resIp = SumariosService.VerificaSeIPValido(FK_Turma, AplicacaoOrigem, IP, FK_Escola)

                If Not resIp.IsValid Then
                    Return {resIp.Message}
                End If
            End If

            ' When this returns False, the fixed message below reports that the slot is marked as
            ' an absence.
            Dim haPermissao = serviceProfessorHorario.GetIfTeacherCanDoSummary(Dia, HoraInicio, HoraTermo, FK_Disciplina, NumeroTurno, FK_Turma,
                                                                              FK_GrupoOpcaoDisciplinar, FK_TipoDisciplina,
                                                                              FK_Professor, GrupoApoio, FK_ActividadeNaoLectiva, AplicacaoOrigem)

            If Not haPermissao Then
                Return {"Não é possível redigir o sumário porque está marcado como falta."}
            End If

            ' An empty list signals success; callers test HasItems, not Nothing.
            Return New List(Of String)()

        End Function

        ''' <summary>
        ''' True only when the setting allows it, the Profissional subsystem is present and
        ''' DaListaTurmasDirectorCursoNoAnoLectivo lists at least one class for this teacher in
        ''' AnoLectivo.
        ''' </summary>
        Private Function VerificaProfessorDCPodeAlterarSumarios() As Boolean

            ' AndAlso keeps the service call from running when the setting is off or the subsystem
            ' is absent.
            If ProfissionalSumariosDCPodeMexer AndAlso SubSistema.TemProfissional(False) Then

                Dim turmaprofservice = New BriteRix.DAL.TurmaWebService()

                Return turmaprofservice.DaListaTurmasDirectorCursoNoAnoLectivo(AnoLectivo, FK_Professor).Any()

            End If

            Return False

        End Function

        ''' <summary>
        ''' The checks run in a fixed order: EApoio wins over ECargo, and only summaries that are
        ''' neither reach the lesson validators. Example: a support summary from the Profissional
        ''' application gets SumariosApoiosProfissionalHelper even if ECargo is also True.
        ''' </summary>
        Private Function DaValidador(EApoio As Boolean, ECargo As Boolean, Modalidade As ModalidadeDeEnsino, AplicacaoOrigem As AppItem, fkEscola As Integer, IP As String,
                                     dataInicio1P_Turma As Date?, dataFim3P_Turma As Date?,
                                     idTurma As Integer, idAlunosDisciplinaProfessor As Integer) As ISumariosHelper

            ' Every branch below assigns a validator, so the Nothing start value is never
            ' returned.
            Dim validador As ISumariosHelper = Nothing

            If EApoio Then
                ' Support summaries split on the application, not on the modality.
                If AplicacaoOrigem = AppItem.Profissional Then
                    validador = New SumariosApoiosProfissionalHelper(FK_Professor, AnoLectivo, DataInicio_1P, DataFim_3P,
                                                                     IgnorarRestricoesEscritaSumario,
                                                                     ProfissionalNumeroMaximoDiasParaFazerSumario, ProfissionalNumeroMaximoMinutosParaFazerSumario,
                                                                     ProfissionalUsarGamaIPs, ProfessorDCPodeAlterarSumarios,
                                                                     fkEscola, IP)
                Else
                    validador = New SumariosApoiosAlunosHelper(FK_Professor, AnoLectivo, DataInicio_1P, DataFim_3P,
                                                             VeSeAlunoJaTemSumario, IgnorarRestricoesEscritaSumario,
                                                             NumeroMaximoDiasParaFazerSumarioNaoLetivo, NumeroMaximoMinutosParaFazerSumarioNaoLetivo)
                End If

            ElseIf ECargo Then
                ' Role summaries get both the year's bounds and the per-class dates.
                validador = New SumariosCargosHelper(FK_Professor, AnoLectivo, DataInicio_1P, DataFim_3P, dataInicio1P_Turma, dataFim3P_Turma, IgnorarRestricoesEscritaSumario,
                                                     NumeroMaximoDiasParaFazerSumarioNaoLetivo, NumeroMaximoMinutosParaFazerSumarioNaoLetivo)
            Else
                ' Recorrente and EFA are chosen by application, but Profissional lessons by
                ' modality. A Profissional modality arriving with any other application therefore
                ' still gets SumariosAulasProfissionalHelper.
                If AplicacaoOrigem = AppItem.Recorrente Then
                    validador = New SumariosAulasRecorrenteHelper(FK_Professor, AnoLectivo, DataInicio_1P, DataFim_3P,
                                                                  IgnorarRestricoesEscritaSumario,
                                                                  RecorrenteNumeroMaximoDiasParaFazerSumario,
                                                                  RecorrenteUsarGamaIPs, RecorrenteSumariosPeloHorario,
                                                                  RecorrenteSumariosPorHoraInicioFim, fkEscola, IP, IsProfessor)
                ElseIf AplicacaoOrigem = AppItem.EFA Then
                    validador = New SumariosAulasEFAHelper(FK_Professor, AnoLectivo, DataInicio_1P, DataFim_3P,
                                                                IgnorarRestricoesEscritaSumario,
                                                                EFAUsarGamaIPs, fkEscola, IP, Me.IsProfessor)
                ElseIf Modalidade = ModalidadeDeEnsino.Profissional Then
                    validador = New SumariosAulasProfissionalHelper(FK_Professor, AnoLectivo, DataInicio_1P, DataFim_3P, IgnorarRestricoesEscritaSumario,
                                                                    ProfissionalSumariosPorHoraInicioFim,
                                                                    ProfessorDCPodeAlterarSumarios,
                                                                    fkEscola, IP)
                Else

                    ' With no class (idTurma 0), SumariosAulasArtisticoHelper is used and keyed by
                    ' idAlunosDisciplinaProfessor. Any other class id goes to
                    ' SumariosAulasAlunosHelper.
                    If idTurma = 0 Then
                        validador = New SumariosAulasArtisticoHelper(FK_Professor, AnoLectivo, DataInicio_1P, DataFim_3P,
                                                          dataInicio1P_Turma, dataFim3P_Turma,
                                                          PontualidadeSumarioPermitida, VeSeAlunoJaTemSumario,
                                                          IgnorarRestricoesEscritaSumario, idAlunosDisciplinaProfessor)
                    Else
                        validador = New SumariosAulasAlunosHelper(FK_Professor, AnoLectivo, DataInicio_1P, DataFim_3P,
                                                          dataInicio1P_Turma, dataFim3P_Turma,
                                                          PontualidadeSumarioPermitida, VeSeAlunoJaTemSumario,
                                                          IgnorarRestricoesEscritaSumario)
                    End If
                End If
            End If

            Return validador

        End Function

    End Class

End Namespace
