' Decides whether a teacher may write a lesson summary in the professional-course module, and
' whether a filled-in summary may be saved. ValidaEscritaDeSumario first checks that the module is
' available, that the input is complete and that the teacher belongs to the shift. It then looks
' up an existing summary across the shift offers; a new one is prefilled and checked against
' deadline extensions, the timetable and the date window, while a stored one is only checked for
' date validity. ValidaGravacaoDeSumario reruns that write validation on the submitted data and
' overlays the user's fields. It then records each rule as a message mapped to a failure flag and
' appends the resulting messages to Erros. Both entry points read the configuration that the
' constructor copies into the instance properties.
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.Profissional

Namespace GLOBAL_.Helpers.Sumarios
Public Class SumariosAulasProfissionalHelper
    Implements ISumariosHelper

    ''' <summary>
    ''' Read by both entry points. Validation calls never change these values, so one instance can
    ''' check several summaries with the same configuration.
    ''' </summary>
    Public Property AnoLectivo As Integer
    Public Property FK_Escola As Integer
    Public Property IP As String
    ''' <summary>
    ''' DataInicio_1P and DataFim_3P bound the window passed to every date validity check, both for
    ''' writing and for saving.
    ''' </summary>
    Public Property DataInicio_1P As Date
    Public Property DataFim_3P As Date
    ''' <summary>
    ''' When True, these checks are skipped: shift membership, timetable, module limit and date
    ''' validity. Only the plain interval check still runs for new summaries, and the
    ''' duplicate-summary checks on save still run.
    ''' </summary>
    Public Property IgnorarRestricoesEscritaSumario As Boolean
    ''' <summary>
    ''' Stamped on new summaries as their teacher and used by ValidaSumarioHorario. The per-call
    ''' FK_Professor argument drives the other permission checks.
    ''' </summary>
    Public Property FK_Professor As Integer

    ''' <summary>
    ''' Obsolete with the error flag set to True, so any reference to these properties is a compile
    ''' error and no code in the class reads them.
    ''' </summary>
    <Obsolete("Esta configuração passou para as turmas", True)>
    Public Property ProfissionalNumeroMaximoMinutosParaFazerSumario As Integer
    <Obsolete("Esta configuração passou para as turmas", True)>
    Public Property ProfissionalNumeroMaximoDiasParaFazerSumario As Integer
    <Obsolete("Esta configuração passou para as turmas", True)>
    Public Property ProfissionalUsarGamaIPs As Boolean
    ''' <summary>
    ''' When True, the shift membership checks in write validation and the date validity check on
    ''' save are both skipped.
    ''' </summary>
    Public Property ProfessorDCPodeAlterarSumarios As Boolean
    <Obsolete("Esta configuração passou para as turmas", True)>
    Public Property ProfissionalSumariosPeloHorario As Boolean
    ''' <summary>
    ''' Selects time mode. True means start/end times: the lesson-time id is looked up at write
    ''' time, times are required, and the time-based duplicate overload is used. False means a
    ''' lesson-time id is required instead.
    ''' </summary>
    Public Property ProfissionalSumariosPorHoraInicioFim As Boolean

    ''' <summary>
    ''' Forwards to the main constructor and drops the four retired arguments. Because it is marked
    ''' as an error, compiled callers cannot use it.
    ''' </summary>
    <Obsolete("Os parâmetros ProfissionalUsarGamaIPs, ProfissionalSumariosPeloHorario, ProfissionalNumeroMaximoMinutosParaFazerSumario e ProfissionalNumeroMaximoDiasParaFazerSumario já não são necessários.", True)>
    Sub New(FK_Professor As Integer, AnoLectivo As Integer, DataInicio1P As Date, DataFim3P As Date, IgnorarRestricoesEscritaSumario As Boolean, ProfissionalNumeroMaximoDiasParaFazerSumario As Integer, ProfissionalNumeroMaximoMinutosParaFazerSumario As Integer, ProfissionalUsarGamaIPs As Boolean, ProfissionalSumariosPeloHorario As Boolean, ProfissionalSumariosPorHoraInicioFim As Boolean, ProfessorDCPodeAlterarSumarios As Boolean, FK_Escola As Integer, IP As String)
        Me.New(FK_Professor, AnoLectivo, DataInicio1P, DataFim3P, IgnorarRestricoesEscritaSumario, ProfissionalSumariosPorHoraInicioFim, ProfessorDCPodeAlterarSumarios, FK_Escola, IP)
    End Sub

    ''' <summary>
    ''' Copies each argument into its property without checking it, so callers are responsible for
    ''' supplying consistent term dates and flags.
    ''' </summary>
    Sub New(FK_Professor As Integer, AnoLectivo As Integer, DataInicio1P As Date, DataFim3P As Date, IgnorarRestricoesEscritaSumario As Boolean, ProfissionalSumariosPorHoraInicioFim As Boolean, ProfessorDCPodeAlterarSumarios As Boolean, FK_Escola As Integer, IP As String)
        Me.FK_Professor = FK_Professor
        Me.AnoLectivo = AnoLectivo
        Me.DataInicio_1P = DataInicio1P
        Me.DataFim_3P = DataFim3P
        Me.IgnorarRestricoesEscritaSumario = IgnorarRestricoesEscritaSumario
        Me.FK_Escola = FK_Escola
        Me.IP = IP
        Me.ProfissionalSumariosPorHoraInicioFim = ProfissionalSumariosPorHoraInicioFim
        Me.ProfessorDCPodeAlterarSumarios = ProfessorDCPodeAlterarSumarios
    End Sub

    ''' <summary>
    ''' Interface adapter: unpacks a timetable entry into the full overload, taking IDTempoLetivo as
    ''' the lesson-time id.
    ''' </summary>
    Public Function ValidaEscritaDeSumario(horario As DTOHorarioDocenteConjunto) As DTOSumariosComValidacao Implements ISumariosHelper.ValidaEscritaDeSumario
        Return ValidaEscritaDeSumario(horario.Dia, horario.HoraInicio, horario.HoraTermo, horario.IDTempoLetivo, horario.FK_Professor, horario.FK_Turma, horario.FK_Disciplina, horario.FK_TipoDisciplina, horario.FK_OfertaTurno, horario.NumeroTurno, horario.OfertaTurno, horario.ModalidadeDeEnsino)
    End Function

    ''' <summary>
    ''' Builds the DTO that tells the caller whether a summary can be written. Every blocking
    ''' failure returns early through GuardaValidacaoSumario with all the messages gathered so far.
    ''' </summary>
    Public Function ValidaEscritaDeSumario(Dia As Date, HoraInicio As String, HoraTermo As String, FK_TempoLectivo As Integer, FK_Professor As Integer, FK_Turma As Integer, FK_Disciplina As Integer, FK_TipoDisciplina As Integer, FK_OfertaTurno As Integer, NumeroTurno As Integer, OfertasTurno As IEnumerable(Of Tuple(Of Integer, Integer)), ModalidadeDeEnsino As ModalidadeDeEnsino) As DTOSumariosComValidacao

        Dim ValidacaoSumario As New DTOSumariosComValidacao
        Dim errosTodos As New List(Of String)

        ' Without the professional subsystem nothing else is evaluated and a single message is
        ' returned.
        If Not SubSistema.TemProfissional(False) Then
            ValidacaoSumario.GuardaValidacaoSumario(False, False, False, False, {"O programa Profissional não está disponível"})
            Return ValidacaoSumario
        End If

        Dim sumarioService As New TalroZo.Profissional.SumariosService
        Dim professorWebService As New BriteRix.DAL.ProfessorWebServise
        Dim professorCursoService As New BriteRix.DAL.CursoService
        Dim professorService As New BriteRix.DAL.ProfessorService()

        ' Comparing with Nothing tests against the type default, so a Date of its minimum value or
        ' a zero id counts as missing.
        If Dia = Nothing OrElse String.IsNullOrWhiteSpace(HoraInicio) OrElse String.IsNullOrWhiteSpace(HoraTermo) OrElse FK_TempoLectivo = Nothing Then
            errosTodos.Add("Data inválida")
        End If

        ' OfertasTurno must contain items, but FK_OfertaTurno may be zero; zero means the summary
        ' covers all shifts.
        If FK_Professor = Nothing OrElse FK_Disciplina = Nothing OrElse FK_Turma = Nothing OrElse Not OfertasTurno.HasItems Then
            errosTodos.Add("Não é possível determinar o sumário para os dados indicados")
        End If

        ' With no specific shift offer, the teacher must teach every shift of that class and
        ' subject. With one offer, the day must fall inside an active offer period for that
        ' teacher.
        If Not IgnorarRestricoesEscritaSumario AndAlso Not Me.ProfessorDCPodeAlterarSumarios Then
            Dim objInovProfRestService = New BriteRix.DAL.ProfessorWebServise
            If FK_OfertaTurno = Nothing Then
                'Em todos os turnos
                If Not objInovProfRestService.CheckProfessorDaTodosTurnos(FK_Turma, FK_Disciplina, FK_Professor) Then
                    errosTodos.Add("Não é possível escrever um sumário de todos os turnos se não lecionar os mesmos!")
                End If
            Else 'Só um turno
                Dim profTem As Boolean = objInovProfRestService.VerificaSeDocentePodeTerActividadeLectivaA(Dia, FK_Professor, FK_OfertaTurno, True)
                If Not profTem Then
                    errosTodos.Add("A data selecionada não se enquadra nas datas de início e termo de uma oferta ativa desta disciplina.")
                End If
            End If
        End If
        ' Input and permission errors are all gathered before this single return, so the caller
        ' receives every message at once.
        If errosTodos.Any Then
            ValidacaoSumario = New DTOSumariosComValidacao
            ValidacaoSumario.GuardaValidacaoSumario(False, False, False, False, errosTodos)
            Return ValidacaoSumario
        End If

        Dim horaInicioCompleto = Dia.Date.AddTime(HoraInicio)
        Dim horaFinalCompleto = Dia.Date.AddTime(HoraTermo)
        ' Example: offers (10,1),(11,1) have one distinct Item2, giving False. Offers
        ' (10,1),(11,2) have two, giving True, and a new summary then gets a fresh GUID as its
        ' joint-lesson key.
        Dim existe2Aula = OfertasTurno.Select(Function(x) x.Item2).Distinct.Count > 1 'Esta aula tem mais do que 1 tipo de turma?

        ' Offers are tried in ascending Item1 order, and the loop stops once a DTO holds a
        ' positive key. Each pass replaces the DTO, so if nothing is stored, the lookup for the
        ' last offer is what remains.
        For Each ofertaTurno As Tuple(Of Integer, Integer) In OfertasTurno.OrderBy(Function(x) x.Item1)
            'Ver se já existe este sumário BD
            If ValidacaoSumario IsNot Nothing AndAlso ValidacaoSumario.PK_Sumario > 0 Then Exit For
            ValidacaoSumario = New DTOSumariosComValidacao(sumarioService.Get_SumarioNormal(FK_Disciplina, ofertaTurno.Item2, ofertaTurno.Item1, Dia, HoraInicio, HoraTermo))
        Next

        ' Derived from the offer held by the looked-up DTO, before the new-summary branch assigns
        ' FK_OfertaTurno from the argument.
        ValidacaoSumario.FK_GrupoOpcaoDisciplinar = professorCursoService.DaIDGrupoOpcaoDisciplinarPelaOfertaTurno(ValidacaoSumario.FK_OfertaTurno)

        'Caso ainda não exista o sumário
        Dim ComNovoLimite As Boolean = False
        Dim PodeMarcarFaltas As Boolean = False

        ' A zero key means no stored summary was found, so a new one is prefilled from the
        ' arguments.
        If ValidacaoSumario.PK_Sumario = Nothing Then
            ValidacaoSumario.FK_Professor = Me.FK_Professor
            ValidacaoSumario.DataSumario = Dia
            ValidacaoSumario.FK_Turma = FK_Turma
            ValidacaoSumario.FK_Disciplina = FK_Disciplina
            ValidacaoSumario.DataGravacao = Now
            ValidacaoSumario.FK_OfertaTurno = FK_OfertaTurno
            ValidacaoSumario.HoraInicio = HoraInicio
            ValidacaoSumario.HoraTermo = HoraTermo
            ValidacaoSumario.NumeroTurno = NumeroTurno
            ValidacaoSumario.SumarioAulasConjuntas = If(existe2Aula, Guid.NewGuid.ToString(), "")
            ' The sequence number is requested per subject, shift offer, class and day.
            ValidacaoSumario.NumeroSumario = professorService.GetNumeracaoSumario(FK_Disciplina, FK_OfertaTurno, FK_Turma, Dia)

            ' In start/end time mode the lesson-time id is resolved now from the school, year and
            ' class; otherwise the caller's id is kept.
            If ProfissionalSumariosPorHoraInicioFim Then
                'OBTENHO O ID DE TEMPO LETIVO NO MOMENTO DA GRAVAÇÃO.
                Dim anoLectivoservice As New BriteRix.DAL.AnoLectivoService()
                ValidacaoSumario.FK_TempoLectivo = anoLectivoservice.DaPKTempoLectivo(FK_Escola, AnoLectivo, 1, FK_Turma)
            Else
                ValidacaoSumario.FK_TempoLectivo = FK_TempoLectivo
            End If

            ' Asks for an extended deadline covering this class, subject, shift and time span. It
            ' is honoured only while Item1 is still in the future, and Item2 then decides whether
            ' absences may be marked.
            Dim novoLimiteObterResult = (New NovosLimitesParaSumarioService()).GetNovoLimite(FK_Turma, FK_Disciplina, NumeroTurno, horaInicioCompleto, horaFinalCompleto, FK_Professor, FK_TipoDisciplina, ModalidadeDeEnsino)

            If Not IsNothing(novoLimiteObterResult) AndAlso novoLimiteObterResult.Item1 > Now() Then
                'Tolerancia para fazer um sumário a mais
                ComNovoLimite = True
                PodeMarcarFaltas = novoLimiteObterResult.Item2
            Else 'Padrão Inovar
                ' Without an active extension, the timetable must contain this slot and the start
                ' time must pass the date validity check. With restrictions ignored, only the
                ' term-window check runs.
                If Not IgnorarRestricoesEscritaSumario Then
                    If Not professorWebService.VerificaProfessorPodeFazerSumarioPeloHorario(Dia.Date, FK_TempoLectivo, FK_Professor, FK_OfertaTurno, FK_Turma, FK_Disciplina) Then
                        errosTodos.Add("Não existe registo no horário para este sumário.")
                    Else
                        errosTodos.Add(SumariosService.VerificaDataValidadeSumario(horaInicioCompleto, Me.DataInicio_1P, Me.DataFim_3P, FK_Turma, FK_Disciplina, False, AnoLectivo, 0, 0).Message)
                    End If
                Else 'ignorar restrições está a ON
                    errosTodos.Add(Utils.ValidaDataSumarioNoIntervalo(Dia, Me.DataInicio_1P, Me.DataFim_3P).Message)
                End If

                ' Services report a pass as a blank message, so blanks are removed and only real
                ' messages block the summary.
                errosTodos.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x))

                If errosTodos.Any Then
                    ValidacaoSumario.GuardaValidacaoSumario(False, False, False, False, errosTodos)
                    Return ValidacaoSumario
                End If
            End If

            ' Both flags stay False unless an extension was honoured; ValidaGravacaoDeSumario then
            ' skips its date check when ComNovoLimite is True.
            ValidacaoSumario.ComNovoLimite = ComNovoLimite
            ValidacaoSumario.PodeMarcarFaltas = PodeMarcarFaltas

        Else 'Sumario já gravado (para modificar)
            ' A stored summary is only rechecked for date validity, with True marking an edit.
            ' Failures are stored with the first flag True and no early return, so the DTO still
            ' reaches the final assignment.
            If Not IgnorarRestricoesEscritaSumario Then
                errosTodos.Add(SumariosService.VerificaDataValidadeSumario(horaInicioCompleto, Me.DataInicio_1P, Me.DataFim_3P, FK_Turma, FK_Disciplina, True, Me.AnoLectivo, 0, 0).Message)

                errosTodos.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x))
                If errosTodos.Any Then
                    ValidacaoSumario.GuardaValidacaoSumario(True, False, False, False, errosTodos)
                End If
            End If
        End If

        ' Set on every path that gets this far, so the save validation can pass the same offers
        ' back in.
        ValidacaoSumario.OfertasTurno = OfertasTurno.ToList

        Return ValidacaoSumario
    End Function

    ''' <summary>
    ''' A stored summary that keeps its module skips the limit lookup. Example: idSumario 5 with
    ''' modules 3 and 3 returns True at once, while idSumario 0 or modules 3 and 4 go to
    ''' ValidaLimiteTemposDadosModulo.
    ''' </summary>
    Public Shared Function ValidaTemposModulo(idSumario As Integer, idTurma As Integer, idDisciplina As Integer, idModulo As Integer, idModuloAnterior As Integer, idComponente As Integer, idEscola As Integer, idsOfertasTurnos As List(Of Integer), CodigoEscolaMISI As String) As Boolean
        Return If(idSumario <> 0 AndAlso idModulo = idModuloAnterior _
                                   , True _
                                   , Global.TalroZo.GLOBAL_.Profissional.ProfissionalModulosService.ValidaLimiteTemposDadosModulo(idTurma, idDisciplina, idModulo, idComponente, idEscola, idsOfertasTurnos, CodigoEscolaMISI))
    End Function

    ''' <summary>
    ''' Reruns write validation, overlays the user's edits and returns at once on write errors.
    ''' Otherwise each rule stores message to True-if-failing, and the messages from
    ''' Utils.BadDataResult are appended to Erros.
    ''' </summary>
    Public Function ValidaGravacaoDeSumario(sumario As DTOSumariosComValidacao) As DTOSumariosComValidacao Implements ISumariosHelper.ValidaGravacaoDeSumario
        ' Keyed by message, so assigning the same message twice keeps only the last flag.
        Dim validacoes As New Dictionary(Of String, Boolean)
        ' Required fields are checked before any service call or date arithmetic.
        If sumario.FK_Professor = Nothing OrElse sumario.FK_Disciplina = Nothing OrElse sumario.FK_Turma = Nothing OrElse sumario.DataSumario = Nothing OrElse String.IsNullOrWhiteSpace(sumario.HoraInicio) OrElse String.IsNullOrWhiteSpace(sumario.HoraTermo) Then
            sumario.GuardaValidacaoSumario(False, False, False, False, {"Falta preencher informações do sumário!"})
            Return sumario
        End If

        Dim validacaoSumario As DTOSumariosComValidacao = ValidaEscritaDeSumario(sumario.DataSumario, sumario.HoraInicio, sumario.HoraTermo, sumario.FK_TempoLectivo, sumario.FK_Professor, sumario.FK_Turma, sumario.FK_Disciplina, sumario.FK_TipoDisciplina, sumario.FK_OfertaTurno, sumario.NumeroTurno, sumario.OfertasTurno, sumario.TipoDeEnsino)

        ' Captured before the submitted module overwrites it, so ValidaTemposModulo can tell
        ' whether the module changed.
        Dim ModuloAnterior As Integer = validacaoSumario.FK_Modulo
        ' The user's fields are copied even when write validation failed, so a returned error DTO
        ' still carries what was entered.
        validacaoSumario.SumarioAulasConjuntas = sumario.SumarioAulasConjuntas
        validacaoSumario.FK_Modulo = sumario.FK_Modulo
        validacaoSumario.DescricaoSumario = sumario.DescricaoSumario
        validacaoSumario.HoraInicio = sumario.HoraInicio
        validacaoSumario.HoraTermo = sumario.HoraTermo
        If Not IsNothing(validacaoSumario) AndAlso validacaoSumario.TemErros Then
            Return validacaoSumario
        End If

        Dim Inicio As Date = DataInicio_1P
        Dim Fim As Date = DataFim_3P
        Dim horaInicioCompleto = validacaoSumario.DataSumario.Date.AddTime(validacaoSumario.HoraInicio)
        Dim horaFinalCompleto = validacaoSumario.DataSumario.Date.AddTime(validacaoSumario.HoraTermo)
        Dim horarioEnsino As New HorariosService()
        Dim professorWebService As New BriteRix.DAL.ProfessorWebServise
        Dim CursoService As New BriteRix.DAL.CursoService()
        Dim dupSumariosTurma As String = ""

        ' Stored as a failure flag: True when ValidaSumarioHorario refuses the slot.
        validacoes("Não existe registo no horário para este sumário.") = Not ValidaSumarioHorario(validacaoSumario.PK_Sumario, validacaoSumario.DataSumario, validacaoSumario.FK_TempoLectivo, validacaoSumario.FK_Turma, validacaoSumario.FK_Disciplina, validacaoSumario.FK_OfertaTurno)

        ' Sundays are rejected.
        validacoes("Data do sumário inválida.") = validacaoSumario.DataSumario.DayOfWeek = DayOfWeek.Sunday
        If ProfissionalSumariosPorHoraInicioFim Then
            ' A time consisting only of ':' is treated as blank.
            validacoes("Hora de início do sumário inválida.") = validacaoSumario.HoraInicio.Trim = "" OrElse validacaoSumario.HoraInicio.Trim = ":"
            validacoes("Hora de termo do sumário inválida.") = validacaoSumario.HoraTermo.Trim = "" OrElse validacaoSumario.HoraTermo.Trim = ":"
        Else
            validacoes("Não indicou o tempo letivo.") = validacaoSumario.FK_TempoLectivo = Nothing
        End If
        validacoes("Não indicou o módulo.") = validacaoSumario.FK_Modulo = Nothing
        If Trim(validacaoSumario.DescricaoSumario) = "" Then
            validacoes("Não escreveu o sumário.") = True
        Else
            ' The text is flagged when it contains six consecutive CRLF line breaks anywhere.
            validacoes("Verifique o texto do sumário.") = InStr(validacaoSumario.DescricaoSumario, vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf, CompareMethod.Text) <> 0
        End If

        If Not IgnorarRestricoesEscritaSumario Then
            ' The module limit is checked only once a module is chosen. With no shift offer, all
            ' offers of that subject, class and teacher are gathered, and the training component
            ' is taken from the first one.
            If Not validacoes("Não indicou o módulo.") Then
                Dim ListaOfertas = New List(Of Integer)
                If validacaoSumario.FK_OfertaTurno = Nothing Then
                    'Caso em que tem ofertaTurno = nothing
                    ListaOfertas = CursoService.DaListaIDOfertaTurnoDisciplinaComTurnos(validacaoSumario.FK_Disciplina, validacaoSumario.FK_Turma, validacaoSumario.FK_Professor)
                Else
                    ListaOfertas.Add(validacaoSumario.FK_OfertaTurno)
                End If
                Dim idComponente As Integer = CursoService.DaIDComponenteFormacaoPelaOfertaTurno(ListaOfertas(0))

                validacoes("Já atingiu o limite máximo de sumários para esta disciplina / módulo.") = Not ValidaTemposModulo(validacaoSumario.PK_Sumario, validacaoSumario.FK_Turma, validacaoSumario.FK_Disciplina, validacaoSumario.FK_Modulo, ModuloAnterior, idComponente, FK_Escola, ListaOfertas, "")
            End If

            'Verificar Datas de validade do sumário entre datas
            If Not Me.ProfessorDCPodeAlterarSumarios AndAlso Not validacaoSumario.ComNovoLimite Then
                ' Checks the end time, whereas write validation checked the start time, and passes
                ' whether the summary is already stored.
                Dim ResultDataSumario = SumariosService.VerificaDataValidadeSumario(horaFinalCompleto, Inicio, Fim, validacaoSumario.FK_Turma, validacaoSumario.FK_Disciplina, validacaoSumario.PK_Sumario > 0, Me.AnoLectivo, 0, 0)
                ' The service message itself becomes the key, so its text is reported only when
                ' IsValid is False.
                validacoes(ResultDataSumario.Message) = Not ResultDataSumario.IsValid
            End If
        End If

        ' Duplicate checks apply only to unsaved summaries, using the overload that matches the
        ' time mode.
        If validacaoSumario.PK_Sumario = Nothing Then 'Se o sumário ainda não foi gravado
            Dim PodeGravarSumario As Boolean
            If ProfissionalSumariosPorHoraInicioFim Then
                PodeGravarSumario = professorWebService.VerificaPodeGravarSumario(validacaoSumario.DataSumario, validacaoSumario.FK_Turma, validacaoSumario.FK_Disciplina, validacaoSumario.FK_OfertaTurno, validacaoSumario.FK_Modulo, validacaoSumario.HoraInicio, validacaoSumario.HoraTermo)
            Else
                PodeGravarSumario = professorWebService.VerificaPodeGravarSumario(validacaoSumario.DataSumario, validacaoSumario.FK_Turma, validacaoSumario.FK_Disciplina, validacaoSumario.FK_OfertaTurno, validacaoSumario.FK_TempoLectivo, validacaoSumario.FK_Modulo)
            End If

            validacoes("Já existe um sumário nestas condições.") = Not PodeGravarSumario
            ' The softer same-time duplicate warning is sought only when nothing else failed and
            ' ForcarGravacao is off. If one is found, PodeForcarGravacao lets the caller resubmit
            ' with ForcarGravacao set, which skips this block.
            If Not sumario.ForcarGravacao AndAlso Not validacoes.Any(Function(x) x.Value) AndAlso PodeGravarSumario Then
                ' Subject id 323 bypasses this lookup and leaves dupSumariosTurma empty, so no
                ' warning is raised for it.
                If validacaoSumario.FK_Disciplina <> 323 Then
                    dupSumariosTurma = professorWebService.VerificaJaExisteSumarioTurma_Disciplina_Dia_HoraInicioHoraTermo(validacaoSumario.DataSumario, validacaoSumario.FK_Turma, validacaoSumario.FK_Disciplina, validacaoSumario.FK_OfertaTurno, validacaoSumario.HoraInicio, validacaoSumario.HoraTermo)
                End If

                validacaoSumario.PodeForcarGravacao = dupSumariosTurma <> ""
                validacoes("Atenção!" & vbCrLf & "Já existe um sumário a '" & dupSumariosTurma & "' neste dia para esta turma neste tempo letivo.") = dupSumariosTurma <> ""
            End If
        End If

        ' Every message returned by Utils.ValidaRegrasAGSE is recorded as a failure.
        For Each item In Utils.ValidaRegrasAGSE(validacaoSumario)
            validacoes(item) = True
        Next

        Dim ErrosEncontrados As IEnumerable(Of String) = Utils.BadDataResult(validacoes)
        ' On any error editing is refused, but a summary that is already stored can still be
        ' opened.
        If ErrosEncontrados.Any Then
            validacaoSumario.Erros.AddRange(ErrosEncontrados)
            validacaoSumario.PodeEditar = False
            validacaoSumario.PodeAbrir = validacaoSumario.PK_Sumario > 0
        End If

        Return validacaoSumario

    End Function

    ''' <summary>
    ''' Returns True unless restrictions apply, the class restricts summaries to its timetable, the
    ''' summary is new, and the timetable check fails for the instance FK_Professor.
    ''' </summary>
    Private Function ValidaSumarioHorario(idSumario As Integer, dataSumario As Date, idTempoLectivo As Integer, idTurma As Integer, idDisciplina As Integer, idOfertaTurno As Integer) As Boolean
        Dim PodeFazerSumarioPorHorario As Boolean = True

        Dim dadosExtraService As New DadosExtraTurmaProfissionalService()
        Dim dadosExtraRaw As String = dadosExtraService.GetDadosExtraRaw(idTurma)
        ' Exists is evaluated first, so Get is only reached when the SUMARIOS entry is present in
        ' the class's extra data.
        Dim turmaComHorario As Boolean = dadosExtraService.Exists(dadosExtraRaw, IDadosExtraTurmaService.Key.SUMARIOS) AndAlso dadosExtraService.Get(Of InovarDal.DataStructRegular.ConfigTurmaSumario)(dadosExtraRaw).SumarioRestritoAoHorario
        If Not IgnorarRestricoesEscritaSumario Then
            If turmaComHorario AndAlso idSumario = 0 Then
                Dim professorWebService As New BriteRix.DAL.ProfessorWebServise
                PodeFazerSumarioPorHorario = professorWebService.VerificaProfessorPodeFazerSumarioPeloHorario(dataSumario.Date, idTempoLectivo, FK_Professor, idOfertaTurno, idTurma, idDisciplina)
            End If
        End If
        Return PodeFazerSumarioPorHorario
    End Function
End Class
End Namespace
