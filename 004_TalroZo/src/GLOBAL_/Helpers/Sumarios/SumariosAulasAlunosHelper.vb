' Decides whether a lesson summary may be written or saved for a timetable slot, and returns the
' summary together with its validation state. ValidaEscritaDeSumario finds an existing summary
' across the slot's shift offerings, or prepares a new numbered one. It then runs the date-window,
' new-limit and duplicate-student checks, storing any failure through GuardaValidacaoSumario and
' returning early. ValidaGravacaoDeSumario reruns that check with the stored fields and copies
' back the user's text, module and topics. It then gathers further errors in a message-to-flag
' dictionary, which Utils.BadDataResult turns into the error list. The constructor's year, term
' dates and flags apply unchanged to every call.
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_.ConteudosProgramaticos
Imports MilaLia.AGSEServer.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports i9.Services.Extensions

Namespace GLOBAL_.Helpers.Sumarios
    Public Class SumariosAulasAlunosHelper
        Implements ISumariosHelper
        Public Property PontualidadeSumarioPermitida As Boolean
        Public Property VeSeAlunoJaTemSumario As Boolean
        Public Property AnoLectivo As Integer
        Public Property DataInicio_1P As Date
        Public Property DataFim_3P As Date
        ''' <summary>
        ''' Class term start; the constructor falls back to DataInicio_1P when no class date is
        ''' supplied, so this is never left unset.
        ''' </summary>
        Public Property DataInicio_1PTurma As Date
        Public Property DataFim_3PTurma As Date
        ''' <summary>
        ''' When True, three checks change: the active-offering check is skipped, new summaries only
        ''' need to fall inside the class term window, and edits of stored summaries skip the
        ''' edit-permission check.
        ''' </summary>
        Public Property IgnorarRestricoesEscritaSumario As Boolean
        ''' <summary>
        ''' This instance value, not the parameter of the same name, is stamped on new summaries;
        ''' the parameter only feeds the lookups.
        ''' </summary>
        Public Property FK_Professor As Integer

        Public Sub New(FK_Professor As Integer, AnoLectivo As Integer, DataInicio1P As Date, DataFim3P As Date, DataInicio_1PTurma As Nullable(Of Date), DataFim_3PTurma As Nullable(Of Date), PontualidadeSumarioPermitida As Boolean, VeSeAlunoJaTemSumario As Boolean, IgnorarRestricoesEscritaSumario As Boolean)
            Me.FK_Professor = FK_Professor
            Me.AnoLectivo = AnoLectivo
            Me.DataInicio_1P = DataInicio1P
            Me.DataFim_3P = DataFim3P
            Me.DataInicio_1PTurma = If(DataInicio_1PTurma.HasValue, DataInicio_1PTurma.Value, DataInicio_1P)
            Me.DataFim_3PTurma = If(DataFim_3PTurma.HasValue, DataFim_3PTurma.Value, DataFim_3P)
            Me.PontualidadeSumarioPermitida = PontualidadeSumarioPermitida
            Me.VeSeAlunoJaTemSumario = VeSeAlunoJaTemSumario
            Me.IgnorarRestricoesEscritaSumario = IgnorarRestricoesEscritaSumario
        End Sub

        ''' <summary>
        ''' Unpacks the timetable DTO into the detailed overload, so both entry points share one
        ''' validation path.
        ''' </summary>
        Public Function ValidaEscritaDeSumario(horario As DALDTOs.DTOHorarioDocenteConjunto) As DALDTOs.DTOSumariosComValidacao Implements ISumariosHelper.ValidaEscritaDeSumario
            Return ValidaEscritaDeSumario(horario.Dia, horario.HoraInicio, horario.HoraTermo, horario.FK_Professor, horario.FK_Turma, horario.FK_Disciplina, horario.FK_GrupoOpcaoDisciplinar, horario.FK_TipoDisciplina, horario.FK_OfertaTurno, horario.NumeroTurno, horario.OfertaTurno, horario.ModalidadeDeEnsino, horario.AplicacaoOrigem)
        End Function

        ''' <summary>
        ''' Builds the result in a fixed order: input checks, lookup over the offerings,
        ''' non-numbered block, active-offering check, then separate paths for new and stored
        ''' summaries, and finally the planning data, which is filled on every path that gets past
        ''' the early returns.
        ''' </summary>
        Public Function ValidaEscritaDeSumario(Dia As Date, HoraInicio As String, HoraTermo As String, FK_Professor As Integer, FK_Turma As Integer, FK_Disciplina As Integer, FK_GrupoOpcaoDisciplinar As Integer, FK_TipoDisciplina As Integer, FK_OfertaTurno As Integer, NumeroTurno As Integer, OfertasTurno As IEnumerable(Of Tuple(Of Integer, Integer)), ModalidadeDeEnsino As ModalidadeDeEnsino, AplicacaoOrigem As MilaLia.Core.Shared.AppItem) As DALDTOs.DTOSumariosComValidacao
            Dim service As New SumariosService
            Dim AjusteCompativeisPorComeco As Boolean
            Dim PodePapelariaMarcarFaltas As Boolean
            Dim ValidaPodeDarAula As ValidationResult
            Dim professorService As ProfessorService
            Dim mostraSumarioAulasConjuntas As Boolean
            Dim sumariosComValidacao As DALDTOs.DTOSumariosComValidacao
            Dim dataInvalidErrorMsgs As New List(Of String)
            ' Both input checks run before returning, so a caller can receive both messages at
            ' once; a Dia equal to the default Date counts as missing.
            If Dia = Nothing OrElse String.IsNullOrWhiteSpace(HoraInicio) OrElse String.IsNullOrWhiteSpace(HoraTermo) Then
                dataInvalidErrorMsgs.Add("Data inválida")
            End If
            If FK_Professor = 0 OrElse FK_Disciplina = 0 OrElse FK_Turma = 0 OrElse OfertasTurno.HasItems = False Then
                dataInvalidErrorMsgs.Add("Não é possível determinar o sumário para os dados indicados")
            End If

            If (dataInvalidErrorMsgs.Any) Then
                Return DALDTOs.DTOSumariosComValidacao.NovoSumarioInvalido(dataInvalidErrorMsgs)
            End If
            ' Hour strings are joined to the day; DataInicio drives the validity and edit checks,
            ' while DataFim is only used by the new-limit lookup.
            Dim DataInicio = Dia.Date.AddTime(HoraInicio)
            Dim DataFim = Dia.Date.AddTime(HoraTermo)
            sumariosComValidacao = Nothing
            ' Item2 is the shift number; e.g. offerings (10,1) and (11,2) give two distinct
            ' shifts, so this is a joint lesson, while (10,1) and (11,1) give one shift and it is
            ' not.
            mostraSumarioAulasConjuntas = OfertasTurno.Select(Function(x) x.Item2).Distinct.Count > 1

            Dim currentOfertaTurno As Tuple(Of Integer, Integer)
            ' Offerings are tried in key order and the loop stops once a stored summary
            ' (PK_Sumario > 0) is found; if none is found, the last lookup stays, with PK 0. The
            ' HasItems check above guarantees at least one pass, so the result is never Nothing
            ' below.
            For Each currentOfertaTurno In OfertasTurno.OrderBy(Function(x) x.Item1) 'KeyOfertaTurno, KeyNumeroTurno
                If (sumariosComValidacao IsNot Nothing AndAlso sumariosComValidacao.PK_Sumario > 0) Then
                    Exit For
                End If
                ' Each lookup uses the discipline, the shift number (Item2), the offering key
                ' (Item1), the day and both hours.
                sumariosComValidacao = New DALDTOs.DTOSumariosComValidacao(service.Get_SumarioNormal(FK_Disciplina, currentOfertaTurno.Item2, currentOfertaTurno.Item1, Dia, HoraInicio, HoraTermo))
            Next

            'Verificar, antes de Tudo, se o Sumário em causa releva do regime de faltas (Indicado de forma 'local', podendo ser alterado pelo Docente, ou de forma geral via Gestão)
            'Em caso afirmativo, não é possível marcar, alterar..., qualquer Falta para o Sumário                    
            If sumariosComValidacao.SemNumeracaoPelaGestao Then
                sumariosComValidacao.GuardaValidacaoSumario(False, False, False, False, {"A edição não é permitida dado que o sumário foi marcado, superiormente, como não numerado. Para mais informações, contacte o administrador da plataforma."})
                Return sumariosComValidacao
            End If


            professorService = New ProfessorService
            ' This check uses the FK_OfertaTurno parameter, not the offerings iterated above.
            If Not IgnorarRestricoesEscritaSumario AndAlso Not professorService.VerificaSeDocentePodeTerActividadeLectivaA(Dia, FK_Professor, FK_OfertaTurno) Then
                sumariosComValidacao.GuardaValidacaoSumario(False, False, False, False, {"A data selecionada não se enquadra nas datas de início e termo de uma oferta ativa desta disciplina."})
                Return sumariosComValidacao
            End If

            ' Both flags start False and only the new-limit branch can raise them.
            AjusteCompativeisPorComeco = False : PodePapelariaMarcarFaltas = False

            ' PK_Sumario of 0 means nothing is stored yet, so the DTO is filled in as a new
            ' summary for this slot.
            If sumariosComValidacao.PK_Sumario = 0 Then
                sumariosComValidacao.FK_Professor = Me.FK_Professor
                sumariosComValidacao.DataSumario = Dia
                sumariosComValidacao.FK_Turma = FK_Turma
                sumariosComValidacao.FK_Disciplina = FK_Disciplina
                sumariosComValidacao.DataGravacao = Now
                sumariosComValidacao.FK_OfertaTurno = FK_OfertaTurno
                sumariosComValidacao.HoraInicio = HoraInicio
                sumariosComValidacao.HoraTermo = HoraTermo
                sumariosComValidacao.NumeroTurno = NumeroTurno
                ' A joint lesson gets a fresh GUID that ties the summaries of its shifts together;
                ' single-shift lessons keep an empty string.
                sumariosComValidacao.SumarioAulasConjuntas = If(mostraSumarioAulasConjuntas, Guid.NewGuid().ToString, "")
                sumariosComValidacao.NumeroSumario = 0
                sumariosComValidacao.FK_GrupoOpcaoDisciplinar = FK_GrupoOpcaoDisciplinar
                sumariosComValidacao.FK_TipoDisciplina = FK_TipoDisciplina
                sumariosComValidacao.Aplicacao = AplicacaoOrigem

                ' The final number comes from the service using every shift number of the slot,
                ' the day and the start hour, replacing the 0 set above.
                sumariosComValidacao.NumeroSumario = service.DaNumeroSeguinteParaSumario(OfertasTurno.Select(Function(x) x.Item2), Dia, HoraInicio)

                If IgnorarRestricoesEscritaSumario Then
                    ' With restrictions ignored, only the class term window is checked; any blank
                    ' message is dropped below, so only real failures count.
                    dataInvalidErrorMsgs.Add(Utils.ValidaDataSumarioNoIntervalo(Dia, Me.DataInicio_1PTurma, Me.DataFim_3PTurma).Message)
                Else
                    'Verificar se a data do sumário já vai de encontro à data válida do horário em causa e vê se há algum novo limite a considerar
                    ValidaPodeDarAula = SumariosService.VerificaDataValidadeSumario(DataInicio, Me.DataInicio_1PTurma, Me.DataFim_3PTurma, FK_Turma, FK_Disciplina, False, Me.AnoLectivo, Me.PontualidadeSumarioPermitida)
                    If Not ValidaPodeDarAula.IsValid Then

                        'Existe novo limite?????
                        Dim novoLimite = New NovosLimitesParaSumarioService().GetNovoLimite(FK_Turma, FK_Disciplina, NumeroTurno, DataInicio, DataFim, FK_Professor, FK_TipoDisciplina, ModalidadeDeEnsino)
                        ' Item1 is the limit deadline and must still be after Now; Item2 decides
                        ' whether faults may be marked under that limit.
                        If Not IsNothing(novoLimite) AndAlso novoLimite.Item1 > Now Then
                            'Como sumario esta dentro do limite atraves de uma Novo limite vamos guardar esse texto
                            AjusteCompativeisPorComeco = True
                            PodePapelariaMarcarFaltas = novoLimite.Item2
                        Else
                            dataInvalidErrorMsgs.Add(ValidaPodeDarAula.Message)
                        End If
                    End If

                End If
                ' Blank messages are removed so a passing check leaves the list empty and does not
                ' block the summary.
                dataInvalidErrorMsgs.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x))


                If dataInvalidErrorMsgs.Any() Then
                    sumariosComValidacao.GuardaValidacaoSumario(False, False, False, False, dataInvalidErrorMsgs)
                    Return sumariosComValidacao
                End If

                ' Optional duplicate check across all distinct shift numbers and offering keys of
                ' the slot.
                If VeSeAlunoJaTemSumario Then
                    Dim validaSeAlunoJaTemSumario = SumariosService.VerificaSeAlunoJaTemSumario(Dia, HoraInicio, HoraTermo, FK_Disciplina, FK_GrupoOpcaoDisciplinar, FK_TipoDisciplina, OfertasTurno.Select(Function(x) x.Item2).Distinct, OfertasTurno.Select(Function(x) x.Item1).Distinct)
                    If Not validaSeAlunoJaTemSumario.IsValid Then
                        dataInvalidErrorMsgs.Add(validaSeAlunoJaTemSumario.Message)
                        sumariosComValidacao.GuardaValidacaoSumario(False, False, False, False, dataInvalidErrorMsgs)
                        Return sumariosComValidacao
                    End If
                End If

                ' Only new summaries receive the new-limit flags; stored ones keep the values from
                ' the lookup.
                sumariosComValidacao.ComNovoLimite = AjusteCompativeisPorComeco
                sumariosComValidacao.PodeMarcarFaltas = PodePapelariaMarcarFaltas
            Else
                ' Unlike the new-summary path, an edit-window failure does not return early, so
                ' planning topics and offerings are still filled; GuardaValidacaoSumario gets True
                ' as its first flag here.
                If Not IgnorarRestricoesEscritaSumario Then
                    dataInvalidErrorMsgs.Add(SumariosService.VerificaPodeEditarSumario(DataInicio, FK_Turma, FK_Disciplina, Me.AnoLectivo).Message)
                    dataInvalidErrorMsgs.RemoveAll(Function(x) String.IsNullOrWhiteSpace(x))
                    If dataInvalidErrorMsgs.Any() Then
                        sumariosComValidacao.GuardaValidacaoSumario(True, False, False, False, dataInvalidErrorMsgs)
                    End If
                End If
            End If

            ' A stored summary that lacks a joint id but now spans several shifts gets one here.
            If mostraSumarioAulasConjuntas AndAlso sumariosComValidacao.SumarioAulasConjuntas = "" Then
                sumariosComValidacao.SumarioAulasConjuntas = Guid.NewGuid().ToString
            End If

            ' Worked out from the summary's own fields, which for a stored summary come from the
            ' lookup rather than the arguments.
            sumariosComValidacao.UsaPlanificacao = PlanificacaoConteudosService.VerificaSeDeveUsarPlanificacao(sumariosComValidacao.FK_Turma, sumariosComValidacao.FK_Disciplina, sumariosComValidacao.FK_GrupoOpcaoDisciplinar, sumariosComValidacao.FK_TipoDisciplina, sumariosComValidacao.FK_Modulo, AnoLectivo, sumariosComValidacao.Aplicacao)

            If sumariosComValidacao.UsaPlanificacao AndAlso sumariosComValidacao.PK_Sumario > 0 Then
                ' Chosen planning topics can only exist for a stored summary, so they are loaded
                ' only when PK_Sumario > 0.
                sumariosComValidacao.Fks_PlanificacaoConteudosEscolhidos = TopicosSumarioService.GetIdsPlanificacaoSumario(sumariosComValidacao.PK_Sumario).ToList
            End If

            ' The offerings are kept on the DTO so ValidaGravacaoDeSumario can pass them back into
            ' ValidaEscritaDeSumario.
            sumariosComValidacao.OfertasTurno = OfertasTurno.ToList

            Return sumariosComValidacao
        End Function

        ''' <summary>
        ''' Save-time validation: the same checks as for writing, plus checks on content, presence,
        ''' modules and platform rules.
        ''' </summary>
        Public Function ValidaGravacaoDeSumario(sumario As DALDTOs.DTOSumariosComValidacao) As DALDTOs.DTOSumariosComValidacao Implements ISumariosHelper.ValidaGravacaoDeSumario
            Dim validaReposicoes As DALDTOs.DTOSumariosComValidacao
            Dim ErroMsgs As New Generic.Dictionary(Of String, Boolean)
            ' The NumeroTurno = 0 test sits outside the negated group, so a zero shift number
            ' alone rejects the summary.
            If Not (sumario.FK_Professor <> 0 AndAlso sumario.FK_Disciplina <> 0 AndAlso sumario.FK_Turma <> 0 AndAlso sumario.DataSumario <> Nothing AndAlso Not String.IsNullOrWhiteSpace(sumario.HoraInicio) AndAlso Not String.IsNullOrWhiteSpace(sumario.HoraTermo)) OrElse sumario.NumeroTurno = 0 Then
                sumario.GuardaValidacaoSumario(False, False, False, False, {"Falta preencher informações do sumário!"})
                Return sumario
            End If
            ' The rerun returns the stored or new DTO, not the one the user edited, so the
            ' user-entered fields are copied onto it next, before the error return.
            validaReposicoes = ValidaEscritaDeSumario(sumario.DataSumario, sumario.HoraInicio, sumario.HoraTermo, sumario.FK_Professor, sumario.FK_Turma, sumario.FK_Disciplina, sumario.FK_GrupoOpcaoDisciplinar, sumario.FK_TipoDisciplina, sumario.FK_OfertaTurno, sumario.NumeroTurno, sumario.OfertasTurno, sumario.TipoDeEnsino, sumario.Aplicacao)
            validaReposicoes.SumarioAulasConjuntas = sumario.SumarioAulasConjuntas
            validaReposicoes.FK_Modulo = sumario.FK_Modulo
            validaReposicoes.DescricaoSumario = sumario.DescricaoSumario
            validaReposicoes.Fks_PlanificacaoConteudosEscolhidos = sumario.Fks_PlanificacaoConteudosEscolhidos
            ' Errors from the writing checks are returned at once, with the user's text kept,
            ' without the save-only checks.
            If Not IsNothing(validaReposicoes) AndAlso validaReposicoes.TemErros Then
                Return validaReposicoes
            End If

            Dim professorPresencaService = New TalroZo.EnsinoBasico.PresencasProfessor.PresencaService
            ' Each key is a message and each value whether it applies; indexer assignment
            ' overwrites, so a repeated message counts once and its last value wins.
            ErroMsgs("Não escreveu o sumário.") = Trim(validaReposicoes.DescricaoSumario) = ""
            ' Topic selection is only required for numbered summaries that use planning, and fails
            ' unless Planificacao.Try returns True for the summary's offering.
            ErroMsgs("Não selecionou pelo menos um tópico da planificação") = Not validaReposicoes.SemNumeracao AndAlso validaReposicoes.UsaPlanificacao AndAlso Not sumario.Planificacao.Try(sumario.FK_OfertaTurno, False)

            'Como o Utilizador indicou uma Data/Hora de Início e/ou Termo, há que indicar se 
            'pode, ou não, marcar Faltas de Ausência aos Alunos que não tenham sido alvo de marcação
            If validaReposicoes.DataSumario = Nothing OrElse String.IsNullOrWhiteSpace(validaReposicoes.HoraInicio) OrElse String.IsNullOrWhiteSpace(validaReposicoes.HoraTermo) Then
                ErroMsgs("Não selecionou o tempo.") = True
            Else
                ' Blocks the summary when the teacher's presence record does not allow a summary
                ' for this time and group.
                ErroMsgs("Não é possível redigir o sumário na data e hora selecionados porque está marcado como falta.") = Not professorPresencaService.GetIfTeacherCanDoSummary(validaReposicoes.DataSumario, validaReposicoes.HoraInicio, validaReposicoes.HoraTermo, validaReposicoes.FK_Disciplina, validaReposicoes.NumeroTurno, validaReposicoes.FK_Turma, validaReposicoes.FK_GrupoOpcaoDisciplinar, validaReposicoes.FK_TipoDisciplina, validaReposicoes.FK_Professor, validaReposicoes.Grupo, validaReposicoes.FK_ActividadeNaoLectiva, validaReposicoes.Aplicacao)
            End If

            'Validações Vocacional/Modulos
            Dim turmasService = New TurmaServiceNovoLayout
            ' The map holds flags by education level; Vocacional sets the default, and a CEF class
            ' replaces it with the class-discipline UFCD setting.
            Dim datasMap = turmasService.VerificaAnoTurmaPelaTurma(validaReposicoes.FK_Turma)
            Dim turmaDisciplinaUsaModulos = datasMap(TalroZo.EnsinoBasico.NivelEnsino.Vocacional)
            If datasMap(TalroZo.EnsinoBasico.NivelEnsino.CEF) Then
                turmaDisciplinaUsaModulos = ServiceCEF.GetTurmaDisciplinaUsaUFCDs(validaReposicoes.FK_Turma, validaReposicoes.FK_Disciplina)
            End If
            If turmaDisciplinaUsaModulos Then
                Dim cursoService As New TalroZo.EnsinoBasico.Vocacional.CursoService
                ErroMsgs("Módulo inválido.") = validaReposicoes.FK_Modulo = 0
                Dim modulosDaMatriz = cursoService.ListarModulosDaMatriz(validaReposicoes.FK_Disciplina, validaReposicoes.FK_Turma, validaReposicoes.FK_GrupoOpcaoDisciplinar, True)
                ErroMsgs("O módulo escolhido não faz parte do currículo da turma.") = Not modulosDaMatriz.Any(Function(x) x.Pk_MatrizModuloVocacional = validaReposicoes.FK_Modulo)
                ' The joint-lesson module check runs only when both module errors are False, so it
                ' never looks up an invalid module.
                If Not ErroMsgs("Módulo inválido.") AndAlso Not ErroMsgs("O módulo escolhido não faz parte do currículo da turma.") AndAlso validaReposicoes.AulaConjunta Then
                    Dim modulo = cursoService.ListarModulo(validaReposicoes.FK_Modulo)
                    If modulo IsNot Nothing Then
                        Dim turmasEmFalta = cursoService.VerificaVocacionalListaTurmasModuloEmFalta(validaReposicoes.FK_Disciplina, validaReposicoes.SumarioAulasConjuntas, modulo.Numero, modulo.Pk_MatrizModuloVocacional)
                        ' The returned text is its own key; an empty result adds a False entry and
                        ' so raises no error.
                        ErroMsgs(turmasEmFalta) = Not String.IsNullOrWhiteSpace(turmasEmFalta)
                    End If
                End If
            End If

            'Validações globais AGSE
            For Each agseErrorMessage As String In Utils.ValidaRegrasAGSE(validaReposicoes)
                ' Every platform rule message is an error.
                ErroMsgs(agseErrorMessage) = True
            Next

            ' Only entries flagged True become errors; with none, the DTO keeps the state set by
            ' the writing checks.
            Dim BadData = Utils.BadDataResult(ErroMsgs)
            If BadData.Any Then
                validaReposicoes.Erros.AddRange(BadData)
                ' Any save error blocks editing.
                validaReposicoes.PodeEditar = False

                'Faz sentido abrir o sumario mesmo com erros caso ele exista
                validaReposicoes.PodeAbrir = validaReposicoes.PK_Sumario > 0
            End If

            Return validaReposicoes
        End Function

    End Class

    Public Class Utils
        ''' <summary>
        ''' Returns an empty list for Nothing or when no flag is True; otherwise it returns the keys
        ''' of the True entries in dictionary enumeration order.
        ''' </summary>
        Public Shared Function BadDataResult(badData As Generic.Dictionary(Of String, Boolean)) As IEnumerable(Of String)
            If IsNothing(badData) Then Return New List(Of String)
            Dim r = badData.Where(Function(x) x.Value)
            If r.Count = 0 Then Return New List(Of String)
            Return r.Select(Function(x) x.Key)
        End Function

        ''' <summary>
        ''' An inverted range is reported before the date is tested, so an inverted window always
        ''' gives that message rather than the date message.
        ''' </summary>
        Public Shared Function ValidaDataSumarioNoIntervalo(data As Date, dataInicio As Date, dataTermo As Date) As ValidationResult
            If dataInicio > dataTermo Then
                Return ValidationResult.NotValidResult("A data de início é superior à data de termo.")
            ElseIf Not data.IsBetween(dataInicio, dataTermo) Then
                Return ValidationResult.NotValidResult("Data inválida.")
            Else
                Return ValidationResult.ValidResult()
            End If
        End Function

        ''' <summary>
        ''' True for Nothing, for empty or blank text, and for a time whose digits are all missing:
        ''' e.g. "  :  " trims to ":" and counts as empty.
        ''' </summary>
        Public Shared Function ValidaHoraIsEmpty(hora As String) As Boolean
            If String.IsNullOrEmpty(hora) Then Return True

            Dim temp = Trim(hora)
            Return String.IsNullOrEmpty(temp) OrElse temp = ":"
        End Function

        Public Shared Function ValidaTextoSumarioTemEnters(texto As String) As Boolean
            ' Looks for six consecutive CRLF pairs (five blank lines in a row); InStr returns a
            ' position, and any non-zero position converts to True.
            Return InStr(texto, vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf & vbCrLf, CompareMethod.Text)
        End Function

        ''' <summary>
        ''' The empty test comes first, so a whitespace-only text reports the missing summary, not
        ''' the line-break message.
        ''' </summary>
        Public Shared Function ValidaTextoSumarioVazioOuTemEnters(texto As String) As ValidationResult
            If String.IsNullOrEmpty(Trim(texto)) Then
                Return ValidationResult.NotValidResult("Não escreveu o sumário.")
            ElseIf ValidaTextoSumarioTemEnters(texto) Then
                Return ValidationResult.NotValidResult("Verifique o texto do sumário.")
            Else
                Return ValidationResult.ValidResult
            End If
        End Function

        ''' <summary>
        ''' Each rule depends on an AGSE_Manager setting; the future-date rule compares date parts
        ''' only, so any time later today is still accepted.
        ''' </summary>
        Public Shared Function ValidaRegrasAGSE(sumario As DALDTOs.DTOSumariosComValidacao) As IEnumerable(Of String)
            Dim result As New List(Of String)

            If (AGSE_Manager.ValidarTextoSumarios) Then
                ' Only results marked Bloqueado produce an error message.
                Dim validacao = sumario.DescricaoSumario.ValidarTextoSumario()
                If (validacao.Bloqueado) Then
                    result.Add(validacao.Mensagem)
                End If
            End If

            If (AGSE_Manager.BloquearSumariosFuturo AndAlso sumario.DataSumario.Date > DateTime.Today) Then
                result.Add("Não é possível gravar sumários com data posterior à data atual.")
            End If

            Return result
        End Function
    End Class
End Namespace
