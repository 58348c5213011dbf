Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions

Namespace Horarios
''' <summary>
'''     Classe que serve de agregador para manipular a entidade horário.
''' </summary>
Public Class HorarioVM

    ''' <summary>
    ''' Only Regular counts, so Recorrente, EFA and Profissional all give False.
    ''' </summary>
    Public Function IsRegular(ByRef cell As DTOHorarioDocenteConjunto) As Boolean
        Return cell.ModalidadeDeEnsino = ModalidadeDeEnsino.Regular
    End Function

    ''' <summary>
    ''' Only Regular counts, so Recorrente, EFA and Profissional all give False.
    ''' </summary>
    Public Function IsRegular(ByRef cell As DTOHorario) As Boolean
        Return cell.ModalidadeDeEnsino = ModalidadeDeEnsino.Regular
    End Function

    Public Function GetTempoLectivo(ByRef cell As DTOHorarioDocenteConjunto) As Integer
        Return cell.IDTempoLetivo
    End Function

    Public Function GetTempoLectivo(ByRef cell As DTOHorario) As Integer
        Return cell.IDTempoLetivo
    End Function

#Region "Busca de Horários"

    ''' <summary>
    '''     Carrega o horário de um determinado professor dada a data de inicio, e automaticamente procura por todos dias até ao sábado da semana.
    '''     Ele deve carregar automaticamente os horários Regulares e Profissionais. Esta pesquisa considera o turno indicado como parametro.
    ''' </summary>
    ''' <param name="pkProfessor">
    '''     Identificador do docente.
    ''' </param>
    ''' <param name="monday">
    '''     Carrega o horário do docente a partir da data de início e finda no sábado da respectiva semana. Deve ser sempre segunda-feira.
    ''' </param>
    ''' <returns>Lista de boxes da entidade horário, sendo um objecto de Conjunto.</returns>
    ''' <param name="anoLetivo"></param>
    ''' <param name="UsaProfissional"></param>
    Public Function CarregarHorario(pkProfessor As Integer, monday As Date, UsaProfissional As Boolean, anoLetivo As Integer) _
        As List(Of DTOHorarioDocenteConjunto)

        Dim gb = New GLOBAL_.UtilService

        Dim weekDates = gb.DaDatasSemana(monday, False)

        ' DayOfWeek counts Sunday as 0, so this moves the date back to the Monday of its week, but
        ' a Sunday moves forward one day to the following Monday. For example, a Wednesday gives
        ' -3 + 1 = -2 days and lands on the Monday two days earlier, while a Sunday gives +1 and
        ' lands on the next day.
        Dim inicio = monday.AddDays(-monday.DayOfWeek + 1)
        ' Five days after that Monday is Saturday, so the range passed on runs from Monday to
        ' Saturday.
        Dim fim = inicio.AddDays(5)

        ' The argument need not be a Monday, because only the normalised inicio and fim reach the
        ' lookup.
        Return CarregarHorario(pkProfessor, inicio, fim, UsaProfissional, anoLetivo)
    End Function

    ''' <summary>
    '''     Carrega o horário de um determinado docente, dada a data de inicio, e automaticamente procura por todos dias até ao sábado da semana.
    '''     Ele deve carregar automaticamente os horários Regulares e Profissionais.
    '''     Esta pesquisa considera o turno indicado como parametro.
    ''' </summary>
    ''' <param name="pkProfessor">
    '''     Identificador do docente.
    ''' </param>
    ''' <param name="startDate">
    '''     Carrega o horário do docente a partir da data de início e finda no sábado da respectiva semana.
    ''' </param>
    ''' <returns>Lista de boxes da entidade horário.</returns>
    ''' <param name="endDate"></param>
    ''' <param name="UsaProfissional"></param>
    ''' <param name="anoLetivo"></param>
    Public Function CarregarHorario(pkProfessor As Integer, startDate As Date, endDate As Date, UsaProfissional As Boolean,
                                    anoLetivo As Integer) As List(Of DTOHorarioDocenteConjunto)
        Dim lista = CarregarHorarioRegular(pkProfessor, startDate, endDate)

        ' Regular lessons always come first, and professional ones are appended after them only
        ' when UsaProfissional is set. anoLetivo is used only for that second lookup.
        If UsaProfissional Then lista.AddRange(CarregarHorarioProfissional(pkProfessor, startDate, endDate, anoLetivo))

        Return lista
    End Function

    ''' <summary>
    '''     Carrega o horário de um determinado docente para o ano lectivo Regular (Particular e Cooperativo),
    '''     dada a data de início, e automaticamente procura por todos dias até ao sábado da semana.
    '''     Esta pesquisa considera o turno indicado como parametro.
    ''' </summary>
    ''' <param name="pkProfessor">
    '''     Identificador do docente.
    ''' </param>
    ''' <param name="monday">
    '''     Carrega o horário do docente a partir da data de início e finda no sábado da respectiva semana.
    ''' </param>
    ''' <param name="saturday"></param>
    ''' <returns>Lista de boxes da entidade horário.</returns>
    Private Function CarregarHorarioRegular(pkProfessor As Integer, monday As Date, saturday As Date) _
        As List(Of DTOHorarioDocenteConjunto)
        Dim horariosService As New EnsinoBasico.HorariosService
        Return horariosService.Get_HorarioDocenteConjuntoAgrupado(pkProfessor, monday, saturday)
    End Function

    ''' <summary>
    '''     Carrega o horário de um determinado docente para o ano lectivo Profissional.
    ''' </summary>
    ''' <param name="pkProfessor">
    '''     Identificador do docente.
    ''' </param>
    ''' <param name="anoLetivo">
    '''     Ano lectivo escola.
    ''' </param>
    ''' <returns>Lista de boxes da entidade horário.</returns>
    Private Function CarregarHorarioProfissional(pkProfessor As Integer, inicio As Date, fim As Date, anoLetivo As Integer) _
        As List(Of DTOHorarioDocenteConjunto)
        ' The professional lookup also receives the setting for summaries by start and end time,
        ' read again on every call.
        Return GLOBAL_.Profissional.ProfissionalHorariosService.Get_HorarioDocenteConjuntoAgrupado(pkProfessor, inicio, fim,
                                                                                                anoLetivo,
                                                                                                BriteRix.DAL.UtilService.
                                                                                                    GetSumariosPorHoraInicioFim())
    End Function

    ''' <summary>
    '''     Carrega o horário de uma determinada turma, procura por todos dias até ao sábado da semana.
    '''     Ela trata de carregar automaticamente os horários Regulares ou Profissionais, dependendo da modalidadeDeEnsino.
    ''' </summary>
    ''' <param name="idTurma">
    '''     Identificador da Turma.
    ''' </param>
    ''' <param name="anoLetivo">
    '''     Ano lectivo do professor.
    ''' </param>
    ''' <returns>Lista de boxes da entidade horário.</returns>
    ''' <param name="saturday"></param>
    ''' <param name="monday"></param>
    ''' <param name="modalidadeDeEnsino"></param>
    Public Function CarregarHorarioTurma(idTurma As Integer, monday As Date, anoLetivo As Integer,
                                         modalidadeDeEnsino As ModalidadeDeEnsino) As List(Of DTOHorario)

        Dim gb = New GLOBAL_.UtilService

        Dim weekDates = gb.DaDatasSemana(monday, False)

        ' Both bounds come from the week list rather than from the argument, so the caller's date
        ' is replaced by that week's Monday. First throws InvalidOperationException if the list
        ' holds no Monday or no Saturday.
        monday = weekDates.Where(Function(x) x.DayOfWeek = DayOfWeek.Monday).First
        Dim saturday = weekDates.Where(Function(x) x.DayOfWeek = DayOfWeek.Saturday).First

        Return CarregarHorarioTurma(idTurma, monday, saturday, anoLetivo, modalidadeDeEnsino)
    End Function

    ''' <summary>
    '''     Carrega o horário de uma determinada turma se o ano lectivo FOR OU REGULAR OU PROFISSIONAL.
    '''     Ela trata de carregar automaticamente os horários Regulares ou Profissionais, dependendo da modalidadeDeEnsino.
    '''     Ex.: Ele detecta que a modalidadeDeEnsino pertence as horários do Ensino Regular, então carrega todos os horários
    '''     traçados para um determinado peíodo lectivo de uma turma.
    '''     A pesquisa é feita semanalmente.
    ''' </summary>
    ''' <param name="idTurma">
    '''     Identificador da Turma.
    ''' </param>
    ''' <param name="dataInicio">
    '''     Data semanal inicial do período lectivo que se que extrair o horário da Turma pretendida.
    ''' </param>
    ''' <param name="anoLetivo">
    '''     Ano lectivo do professor.
    ''' </param>
    ''' <returns>Lista de boxes da entidade horário.</returns>
    ''' <param name="dataFim"></param>
    ''' <param name="modalidadeDeEnsino"></param>
    Public Function CarregarHorarioTurma(idTurma As Integer, dataInicio As Date, dataFim As Date, anoLetivo As Integer,
                                         modalidadeDeEnsino As ModalidadeDeEnsino) As List(Of DTOHorario)
        Dim lista = New List(Of DTOHorario)

        ' For the professional track the result is the professional class timetable followed by
        ' the regular-view lessons queried with the same professional modality. Without the
        ' professional subsystem an empty list comes back and neither lookup runs.
        If modalidadeDeEnsino = ModalidadeDeEnsino.Profissional Then
            If Not SubSistema.TemProfissional(False) Then
                Return lista
            End If

            Dim vw = New Profissional.ViewModel.HorarioView()
            lista = vw.Get_HorarioTurma(idTurma, dataInicio, dataFim, anoLetivo)

            'Desde o upgrade que os horários profissionais podem lecionados por turmas regulares.
            lista.AddRange(
                (New ViewModel.HorarioView()).Get_HorarioTurma(idTurma, dataInicio, dataFim, modalidadeDeEnsino))
        Else
            Dim vw = New ViewModel.HorarioView()

            lista = vw.Get_HorarioTurma(idTurma, dataInicio, dataFim, modalidadeDeEnsino)
        End If

        Return lista
    End Function

#End Region

#Region "Obtem Estado do Sumário"

    ''' <summary>
    '''     Utilize esste método apenas em casos como o Horário do Docente.
    ''' </summary>
    ''' <param name="schedule"></param>
    ''' <param name="anoLetivoProfissional"></param>
    ''' <returns></returns>
    Public Function GetSummaryEventStatus(schedule As DTOHorarioDocente, anoLetivoProfissional As Integer) _
        As EnsinoBasico.SumariosService.EventStatus
        ' Converting to the grouped type lets every overload share one dispatch by modality.
        Return GetSummaryEventStatus(ConverteParaDTOHorarioDocenteConjunto(schedule), anoLetivoProfissional)
    End Function

    ''' <summary>
    '''     Utilize esste método apenas em casos como o Horário de Turmas.
    ''' </summary>
    ''' <param name="schedule"></param>
    ''' <param name="anoLetivoProfissional"></param>
    ''' <param name="marcaSubstituicoes"></param>
    ''' <returns></returns>
    Public Function GetSummaryEventStatus(schedule As DTOHorario, anoLetivoProfissional As Integer,
                                          Optional marcaSubstituicoes As Boolean = False, Optional ParaHorarioTurma As Boolean = False) _
        As EnsinoBasico.SumariosService.EventStatus
        Return _
            GetSummaryEventStatus(ConverteParaDTOHorarioDocenteConjunto(schedule), anoLetivoProfissional, marcaSubstituicoes, ParaHorarioTurma)
    End Function

    ''' <summary>
    '''     Utilize esste método apenas em casos como o Horário de Turmas.
    ''' </summary>
    ''' <param name="schedule"></param>
    ''' <param name="anoLetivoProfissional"></param>
    ''' <param name="marcaSubstituicoes"></param>
    ''' <returns></returns>
    Public Function GetSummaryEventStatus(schedule As DTOHorarioDocenteConjunto, anoLetivoProfissional As Integer,
                                          Optional marcaSubstituicoes As Boolean = False, Optional ParaHorarioTurma As Boolean = False) _
        As EnsinoBasico.SumariosService.EventStatus
        ' Regular and Recorrente share the basic-education summary service. Only that branch
        ' honours marcaSubstituicoes and ParaHorarioTurma, since the professional branch always
        ' passes False. anoLetivoProfissional is used only by the professional branch.
        Select Case schedule.ModalidadeDeEnsino
            Case ModalidadeDeEnsino.Regular, ModalidadeDeEnsino.Recorrente
                Dim srv = New EnsinoBasico.SumariosService
                Return srv.GetSummaryEventStatus(schedule, marcaSubstituicoes, ParaHorarioTurma)

            Case ModalidadeDeEnsino.EFA
                Dim srv = New EducacaoFormacaoAdultos.HorarioService
                Return srv.GetSummaryEventStatus(schedule)

            Case ModalidadeDeEnsino.Profissional
                If SubSistema.TemProfissional(False) Then
                    Dim srv = New Profissional.SumariosService
                    Return srv.GetSummaryEventStatus(schedule, anoLetivoProfissional, False)
                Else
                    ' Without the professional subsystem, a professional lesson is reported as not
                    ' filled instead of being looked up.
                    Return New EnsinoBasico.SumariosService.EventStatus() With {.IsFilled = False}
                End If

            Case Else
                ' Any other modality gets a default status with nothing set.
                Return New EnsinoBasico.SumariosService.EventStatus()
        End Select
    End Function

#End Region

#Region "Obtem Id Sumário"

    Public Function DaIdSumario(schedule As DTOHorario) As Integer
        Return DaIdSumario(ConverteParaDTOHorarioDocenteConjunto(schedule))
    End Function

    Public Function DaIdSumario(schedule As DTOHorarioDocente) As Integer
        Return DaIdSumario(ConverteParaDTOHorarioDocenteConjunto(schedule))
    End Function

    Public Function DaIdSumario(schedule As DTOHorarioDocenteConjunto) As Integer
        Dim result As Integer

        ' Zero means that no summary was found. It is also returned when the professional
        ' subsystem is absent.
        If schedule.ModalidadeDeEnsino = ModalidadeDeEnsino.Profissional Then
            If Not SubSistema.TemProfissional(False) Then
                Return 0
            End If
            Dim srv = New Profissional.SumariosService
            result = srv.DaIdSumario(schedule)
        Else
            Dim srv = New EnsinoBasico.SumariosService
            If schedule.EApoio Then
                ' Support lessons created in the professional application are looked up among the
                ' professional support summaries, even though their modality is not professional.
                If schedule.AplicacaoOrigem = MilaLia.Core.Shared.AppItem.inovarprofissional Then
                    If SubSistema.TemProfissional(False) Then
                        Dim srvProfissional = New GLOBAL_.Profissional.ProfissionalApoiosService
                        ' The school year is found from a range of one day, the lesson's own date.
                        Dim idAnoLetivo As Integer = GLOBAL_.Profissional.ProfissionalAnoLectivoService.DaAnoLectivoEntreDatas(schedule.Dia, schedule.Dia)
                        Dim sumario As BriteRix.DALDTOs.DTOSumarioApoioIndividual = srvProfissional.Get_SumarioApoioIndividual(schedule.FK_Professor, schedule.FK_Disciplina, schedule.GrupoApoio, schedule.Dia, schedule.HoraInicio, idAnoLetivo, False)
                        ' A missing professional support summary gives 0.
                        result = If(sumario Is Nothing, 0, sumario.Pk_SumarioApoio)
                    Else
                        result = 0
                    End If
                Else
                    result = srv.Get_SumarioApoioIndividual(schedule.FK_Professor, schedule.FK_Disciplina, schedule.GrupoApoio, schedule.Dia, schedule.HoraInicio).Pk_SumarioApoio
                End If
            ElseIf schedule.ECargo Then
                ' Role lessons are matched by teacher, non-teaching activity, class, day, start
                ' time and the teacher-activity link.
                result =
                    srv.Get_SumarioCargo(schedule.FK_Professor, schedule.FK_ActividadeNaoLectiva, schedule.FK_Turma, schedule.Dia, schedule.HoraInicio, schedule.FK_ProfessorActividadeNaoLectiva).PK_SumarioActividadeNaoLectiva
            Else
                ' Ordinary lessons are matched by subject, shift offer, class, day and both start
                ' and end time. The teacher is not part of this key.
                result =
                    srv.Get_SumarioNormal(schedule.FK_Disciplina, schedule.FK_OfertaTurno, schedule.FK_Turma, schedule.Dia,
                                          schedule.HoraInicio, schedule.HoraTermo).PK_ProfessorSumario
            End If
        End If

        Return result
    End Function

#End Region

#Region "Apaga Evento"

    Public Function ApagaEventoMaisSumarios(schedule As DTOHorario, anoLetivoProfissional As Integer, userID As Integer,
                                            perfilUser As String,
                                            userName As String, IP As String) As Boolean
        Dim result = False

        ' Only Regular, Recorrente and Profissional are handled. EFA, any other modality, and
        ' Profissional without its subsystem delete nothing and return False.
        Select Case schedule.ModalidadeDeEnsino
            Case ModalidadeDeEnsino.Regular, ModalidadeDeEnsino.Recorrente
                Dim srv = New EnsinoBasico.HorariosService
                ' Summaries are removed for every lesson grouped into this cell, not only for the
                ' cell's own PK.
                For Each pk In (From x In schedule.Agrupado Select x.PK_Horario)
                    srv.ApagaSumariosDoEvento(pk, userName, IP)
                Next
                result = True

            Case ModalidadeDeEnsino.Profissional

                If SubSistema.TemProfissional(False) Then
                    Dim srvs = New Profissional.SumariosService
                    ' The professional service receives the whole schedule and resolves its
                    ' lessons itself.
                    srvs.ApagaSumariosDoEvento(schedule, anoLetivoProfissional, userID, userName, perfilUser, IP)
                    result = True
                End If
        End Select

        Return result
    End Function

    ''' <summary>
    '''     Utilize esste método apenas em casos como o Horário do Docente.
    ''' </summary>
    ''' <param name="schedule"></param>
    ''' <param name="anoLetivoProfissional"></param>
    ''' <param name="perfilUser"></param>
    ''' <param name="userName"></param>
    ''' <param name="IP"></param>
    ''' <returns></returns>
    Public Function ApagaEventoMaisSumarios(schedule As DTOHorarioDocente, anoLetivoProfissional As Integer,
                                            userID As Integer, perfilUser As String, userName As String, IP As String) _
        As Boolean
        Return ApagaEventoMaisSumarios(schedule.ToDTOHorario(True), anoLetivoProfissional, userID, perfilUser, userName, IP)
    End Function

    ''' <summary>
    '''     Utilize esste método apenas em casos como o Horário de Turmas.
    ''' </summary>
    ''' <param name="schedule"></param>
    ''' <param name="anoLetivoProfissional"></param>
    ''' <param name="perfilUser"></param>
    ''' <param name="userName"></param>
    ''' <param name="IP"></param>
    ''' <returns></returns>
    Public Function ApagaEventoMaisSumarios(schedule As DTOHorarioDocenteConjunto, anoLetivoProfissional As Integer,
                                            userID As Integer, perfilUser As String, userName As String, IP As String) _
        As Boolean
        Return ApagaEventoMaisSumarios(schedule.ToDTOHorario(True), anoLetivoProfissional, userID, perfilUser, userName, IP)
    End Function

    Public Function ApagaEvento(schedule As DTOHorario, userName As String, IP As String) As Boolean
        Dim result = False

        ' Every lesson grouped into the cell is deleted. EFA is not handled here and returns
        ' False.
        Select Case schedule.ModalidadeDeEnsino
            Case ModalidadeDeEnsino.Regular, ModalidadeDeEnsino.Recorrente
                Dim srv = New ViewModel.HorarioView
                srv.Del_Cells((From x In schedule.Agrupado Select x.PK_Horario), userName, IP)
                result = True

            Case ModalidadeDeEnsino.Profissional
                If SubSistema.TemProfissional(False) Then
                    Dim srvp = New Profissional.ViewModel.HorarioView
                    ' The audit text records the day, the class and only the cell's own PK,
                    ' although every grouped PK is deleted.
                    srvp.Del_Cells((From x In schedule.Agrupado Select x.PK_Horario), userName, IP,
                                   "Galmelio Alunos: Utilizador apagou a aula do dia {0} da turma {1} com o PK {2}.".FormatWith(schedule.Dia, schedule.FK_Turma, schedule.PK_Horario))
                    result = True
                End If
        End Select

        Return result
    End Function

    ''' <summary>
    '''     Utilize esste método apenas em casos como o Horário do Docente.
    ''' </summary>
    ''' <param name="schedule"></param>
    ''' <param name="IP"></param>
    ''' <param name="userName"></param>
    ''' <returns></returns>
    Public Function ApagaEvento(schedule As DTOHorarioDocente, userName As String, IP As String) As Boolean
        ' The conversion goes to the grouped type, so only the single PK of this lesson is
        ' deleted.
        Return ApagaEvento(ConverteParaDTOHorarioDocenteConjunto(schedule), userName, IP)
    End Function

    ''' <summary>
    '''     Utilize esste método apenas em casos como o Horário de Turmas.
    ''' </summary>
    ''' <param name="schedule"></param>
    ''' <param name="IP"></param>
    ''' <param name="userName"></param>
    ''' <returns></returns>
    Public Function ApagaEvento(schedule As DTOHorarioDocenteConjunto, userName As String, IP As String) As Boolean
        Dim result = False

        ' Unlike the DTOHorario overload, this deletes only the cell's own PK and leaves the other
        ' lessons grouped with it.
        Select Case schedule.ModalidadeDeEnsino
            Case ModalidadeDeEnsino.Regular, ModalidadeDeEnsino.Recorrente
                Dim srv = New EnsinoBasico.HorariosService
                srv.Del_Cell(schedule.PK_Horario, IP, userName)
                result = True

            Case ModalidadeDeEnsino.Profissional

                If SubSistema.TemProfissional(False) Then
                    Dim srvp = New Profissional.ViewModel.HorarioView
                    srvp.Del_Cells({schedule.PK_Horario}, userName, IP, "Galmelio Alunos: Utilizador apagou a aula do dia {0} da turma {1} com o PK {2}.".FormatWith(schedule.Dia, schedule.FK_Turma, schedule.PK_Horario))
                    result = True
                End If
        End Select

        Return result
    End Function

    Public Function ApagaEventoEntreDatas(schedule As DTOHorario, userName As String, IP As String, inicio As Date, termo As Date) As Boolean
        Dim result = False

        Select Case schedule.ModalidadeDeEnsino
            Case ModalidadeDeEnsino.Regular, ModalidadeDeEnsino.Recorrente, ModalidadeDeEnsino.EFA
                ' A Regular or Recorrente lesson whose origin application is the EFA one is still
                ' deleted through the EFA service.
                If schedule.ModalidadeDeEnsino = ModalidadeDeEnsino.EFA OrElse schedule.AplicacaoOrigem = MilaLia.Core.Shared.AppItem.inovarefa Then
                    Dim srvEfa = New EducacaoFormacaoAdultos.HorarioService
                    srvEfa.DeleteEventoEntreDatas(schedule, inicio, termo, userName, IP)
                Else
                    Dim srv = New EnsinoBasico.HorariosService
                    srv.DeleteEventoEntreDatas(schedule, inicio, termo, userName, IP)
                End If
                result = True

            Case ModalidadeDeEnsino.Profissional
                If SubSistema.TemProfissional(False) Then
                    Dim srvp = New BriteRix.DAL.HorariosService
                    ' Only the cell's own PK is sent, not the grouped ones.
                    srvp.DeleteEventoEntreDatas({schedule.PK_Horario}.ToList(), inicio, termo, userName, IP)
                    result = True
                End If
        End Select

        Return result
    End Function

    Public Function ApagaEventoMaisSumariosEntreDatas(schedule As DTOHorario, anoLetivoProfissional As Integer, userID As Integer,
                                                      perfilUser As String, userName As String, IP As String,
                                                      inicio As Date, termo As Date) As Boolean
        Dim result = False

        Select Case schedule.ModalidadeDeEnsino
            ' Recorrente is not listed here, so for it nothing is deleted and the result is False.
            Case ModalidadeDeEnsino.Regular
                Dim srv = New EnsinoBasico.HorariosService
                For Each pk In (From x In schedule.Agrupado Select x.PK_Horario)
                    srv.DeleteSumariosDoEventoEntreDatas(schedule, inicio, termo, userName, IP)
                Next
                result = True

            Case ModalidadeDeEnsino.EFA
                Dim srvEfa = New EducacaoFormacaoAdultos.SumarioService
                srvEfa.ApagaSumarioEntreDatas(schedule, inicio, termo, userName, IP)
                result = True

            Case ModalidadeDeEnsino.Profissional
                If SubSistema.TemProfissional(False) Then
                    Dim srvs = New Profissional.SumariosService
                    srvs.ApagaSumariosDoEventoEntreDatas(schedule, anoLetivoProfissional, inicio, termo, userID, userName, perfilUser, IP)
                    result = True
                End If
        End Select

        Return result
    End Function

    ''' <summary>
    '''     Dias completos, ou seja, apaga os eventos de 2ªf a 6ªf correspondendo ao dia informado.
    ''' </summary>
    ''' <param name="pkProfessor"></param>
    ''' <param name="dia"></param>
    ''' <param name="IP"></param>
    ''' <param name="userName"></param>
    ''' <returns></returns>
    Public Function ApagaDiasCompletosDoProfessorArtistico(pkProfessor As Integer, dia As Date, apagaAnoInteiro As Boolean, anoLectivo As Integer,
                                                  userName As String, IP As String) As Boolean
        ' A zero teacher id counts as success, with nothing deleted.
        If pkProfessor = 0 Then Return True
        Dim HorariosService As New EnsinoBasico.HorariosService()
        ' With apagaAnoInteiro only the weekday of dia reaches the service, together with the
        ' school year. Otherwise only that exact date is cleared.
        If apagaAnoInteiro Then
            HorariosService.ApagarEventosDoProfessorSemSumariosArtistico(pkProfessor, anoLectivo, dia.DayOfWeek, userName, IP)
        Else
            HorariosService.ApagarEventosDoProfessorSemSumariosArtistico(pkProfessor, dia, userName, IP)
        End If

        Return True
    End Function
    ''' <summary>
    '''     Dias completos, ou seja, apaga os eventos de 2ªf a 6ªf correspondendo ao dia informado.
    ''' </summary>
    ''' <param name="pkProfessor"></param>
    ''' <param name="dia"></param>
    ''' <param name="IP"></param>
    ''' <param name="userName"></param>
    ''' <returns></returns>
    Public Function ApagaDiasCompletosDoProfessor(pkProfessor As Integer, dia As Date, apagaAnoInteiro As Boolean, anoLectivo As Integer, userName As String, IP As String) As Boolean
        ' A zero teacher id counts as success, with nothing deleted.
        If pkProfessor = 0 Then Return True
        Dim HorariosService As New EnsinoBasico.HorariosService()
        ' With apagaAnoInteiro only the weekday of dia reaches the service, together with the
        ' school year. Otherwise only that exact date is cleared.
        If apagaAnoInteiro Then
            HorariosService.ApagarEventosDoProfessorSemSumarios(pkProfessor, anoLectivo, dia.DayOfWeek, userName, IP)
        Else
            HorariosService.ApagarEventosDoProfessorSemSumarios(pkProfessor, dia, userName, IP)
        End If

        Return True
    End Function

    ''' <summary>
    '''     Dias completos, ou seja, apaga os eventos de 2ªf a 6ªf correspondendo ao dia informado.
    ''' </summary>
    ''' <param name="pkTurma"></param>
    ''' <param name="dia"></param>
    ''' <param name="IP"></param>
    ''' <param name="userName"></param>
    ''' <returns></returns>
    Public Function ApagaDiasCompletosDaTurma(pkTurma As Integer, modalidade As ModalidadeDeEnsino, dia As Date, apagaAnoInteiro As Boolean, inicio1PeriodoTurmaProfissional As Date, anoLectivo As Integer,
                                              userName As String, IP As String) As Boolean
        ' Profissional takes the professional path. Every other modality, EFA included, takes the
        ' regular path with its modality passed on.
        If modalidade = ModalidadeDeEnsino.Profissional Then
            Return ApagaDiasCompletosDaTurmaProfissional(pkTurma, dia, apagaAnoInteiro, inicio1PeriodoTurmaProfissional, anoLectivo,
                                                         userName, IP)
        Else
            Return ApagaDiasCompletosDaTurmaRegular(pkTurma, dia, apagaAnoInteiro, anoLectivo, userName, IP, modalidade)
        End If
    End Function

    Private Function ApagaDiasCompletosDaTurmaRegular(pkTurma As Integer, dia As Date, apagaAnoInteiro As Boolean,
                                                      anoLectivo As Integer, userName As String, IP As String, modalidade As ModalidadeDeEnsino) As Boolean
        Dim HorariosService As New EnsinoBasico.HorariosService()

        ' With apagaAnoInteiro only the weekday of dia reaches the service. Otherwise the exact
        ' date is used.
        If apagaAnoInteiro Then
            HorariosService.ApagarEventosDaTurmaSemSumarios(pkTurma, dia.DayOfWeek, userName, IP, modalidade)
        Else
            HorariosService.ApagarEventosDaTurmaSemSumarios(pkTurma, dia, userName, IP, modalidade)
        End If

        Return True
    End Function

    Private Function ApagaDiasCompletosDaTurmaProfissional(pkTurma As Integer, dia As Date, apagaAnoInteiro As Boolean,
                                                           inicio1PeriodoTurma As Date, anoLectivo As Integer,
                                                           userName As String, IP As String) As Boolean
        ' Unlike the regular path, which always returns True, this returns False when the
        ' professional subsystem is absent.
        If Not SubSistema.TemProfissional(False) Then
            Return False
        End If

        Dim HorariosService As New BriteRix.DAL.HorariosService
        Dim ProfessorWebServise As New BriteRix.DAL.ProfessorWebServise
        Dim HorariosServiceProfissional As New GLOBAL_.Profissional.ProfissionalHorariosService
        Dim inicio = dia.Date

        If apagaAnoInteiro Then
            Dim utilServce As New GLOBAL_.UtilService
            inicio = utilServce.DaDatasSemana(inicio1PeriodoTurma, False).First(Function(x) x.DayOfWeek = dia.DayOfWeek)
            If inicio < inicio1PeriodoTurma Then inicio = DateAdd(DateInterval.Day, 7, inicio)

            ' Year-wide deletion uses the weekday of dia and anoLectivo.
            HorariosServiceProfissional.ApagarEventosDaTurmaSemSumarios(pkTurma, dia.DayOfWeek, anoLectivo,
                                                                        userName, IP)
        Else
            HorariosServiceProfissional.ApagarEventosDaTurmaSemSumarios(pkTurma, dia, anoLectivo, userName, IP)
        End If

        Return True
    End Function

#End Region

#Region "Store Events"

    #Region "Copiar Semana - Docente"

    Public Function CopiarSemanaCompletaProfessor(pkProfessor As Integer, monday As Date, dataInicio As Date,
                                                  dataFim As Date,
                                                  semanasAlternadas As Boolean, anoLectivo As Integer, userName As String,
                                                  IP As String) As Boolean
        ' True is returned whenever the copy call returns without throwing.
        CopiaHorarioService.CopiarHorarioDocente(monday, dataInicio, dataFim, pkProfessor, semanasAlternadas,
                                                 anoLectivo, userName, IP, False, 0)
        Return True
    End Function

    Public Function CopiarEventosProfessor(pkProfessor As Integer, pksHorarios As List(Of Integer), substituir As Boolean,
                                           dataInicio As Date, dataFim As Date, semanasAlternadas As Boolean,
                                           anoLectivo As Integer,
                                           userName As String, IP As String) As Boolean
        Dim scv As New EnsinoBasico.HorariosService
        scv.GravarActividadesAtuaisDoProfessorParaOIntervaloEstipulado(pksHorarios, dataInicio, dataFim, pkProfessor, semanasAlternadas, substituir, anoLectivo, userName, IP, False, 0)
        Return True
    End Function

    #End Region

    #Region "Copiar Semana - Turma"

    Public Function CopiarSemanaCompletaTurma(pkTurma As Integer, modalidade As ModalidadeDeEnsino, monday As Date,
                                              dataInicio As Date, dataFim As Date, semanasAlternadas As Boolean,
                                              anoLectivo As Integer,
                                              userName As String, IP As String, app As MilaLia.Core.Shared.AppItem, ProfissionalVerificarCronograma As Boolean, Optional copiarHorasExtra As Boolean = False, Optional idEscola As Integer = 0) As Boolean
        ' Professional copies need the professional subsystem and return False without it, while
        ' regular copies always return True. app goes only to the regular path, and
        ' ProfissionalVerificarCronograma goes only to the professional one.
        If modalidade = ModalidadeDeEnsino.Profissional Then
            Return CopiarSemanaCompletaTurmaProfissional(pkTurma, monday, dataInicio, dataFim, semanasAlternadas,
                                                         anoLectivo, userName, IP, ProfissionalVerificarCronograma, copiarHorasExtra, idEscola)
        End If

        Return CopiarSemanaCompletaTurmaRegular(pkTurma, monday, dataInicio, dataFim, semanasAlternadas, anoLectivo,
                                                userName, IP, app, copiarHorasExtra, idEscola)
    End Function

    Private Function CopiarSemanaCompletaTurmaRegular(pkTurma As Integer, monday As Date, dataInicio As Date,
                                                      dataFim As Date, semanasAlternadas As Boolean, anoLectivo As Integer,
                                                      userName As String, IP As String, app As MilaLia.Core.Shared.AppItem, Optional copiarHorasExtra As Boolean = False, Optional idEscola As Integer = 0) _
        As Boolean
        ' True is returned whenever the copy call returns without throwing.
        CopiaHorarioService.CopiarHorarioTurma(monday, dataInicio, dataFim, pkTurma, semanasAlternadas, anoLectivo,
                                               userName, IP, app, copiarHorasExtra, idEscola)
        Return True
    End Function

    Private Function CopiarSemanaCompletaTurmaProfissional(pkTurma As Integer, monday As Date, dataInicio As Date,
                                                           dataFim As Date, semanasAlternadas As Boolean,
                                                           anoLectivo As Integer,
                                                           userName As String, IP As String, VerificarCronograma As Boolean, Optional copiarHorasExtra As Boolean = False, Optional idEscola As Integer = 0) _
        As Boolean
        If Not SubSistema.TemProfissional(False) Then
            Return False
        End If

        CopiaHorarioService.CopiarHorarioTurmaProfissional(pkTurma, monday, dataInicio, dataFim, semanasAlternadas,
                                                           anoLectivo, userName, IP, VerificarCronograma, copiarHorasExtra, idEscola)

        Return True
    End Function

    #End Region

    #Region "Colar Actividades - Turma"

    Public Function CopiarEventosTurma(pkTurma As Integer, modalidade As ModalidadeDeEnsino, pksHorarios As List(Of Integer),
                                       substituir As Boolean,
                                       dataInicio As Date, dataFim As Date, semanasAlternadas As Boolean,
                                       anoLectivo As Integer, userName As String, IP As String, app As MilaLia.Core.Shared.AppItem, ProfissionalVerificarCronograma As Boolean, profissionalSumariosPorHoraInicioFim As Boolean, Optional copiarHorasExtra As Boolean = False, Optional idEscola As Integer = 0) As Boolean
        ' Selected lessons are routed the same way as whole weeks.
        ' profissionalSumariosPorHoraInicioFim and ProfissionalVerificarCronograma reach only the
        ' professional copy, and app reaches only the regular one.
        If modalidade = ModalidadeDeEnsino.Profissional Then
            Return CopiarEventosTurmaProfissional(pkTurma, pksHorarios, substituir, dataInicio, dataFim,
                                                  semanasAlternadas, anoLectivo, userName, IP, ProfissionalVerificarCronograma, profissionalSumariosPorHoraInicioFim, copiarHorasExtra, idEscola)
        End If

        Return CopiarEventosTurmaRegular(pkTurma, pksHorarios, substituir, dataInicio, dataFim, semanasAlternadas,
                                         anoLectivo, userName, IP, app, copiarHorasExtra, idEscola)
    End Function

    Private Function CopiarEventosTurmaRegular(pkTurma As Integer, pksHorarios As List(Of Integer), substituir As Boolean,
                                               dataInicio As Date, dataFim As Date, semanasAlternadas As Boolean,
                                               anoLectivo As Integer,
                                               userName As String, IP As String, app As MilaLia.Core.Shared.AppItem, Optional copiarHorasExtra As Boolean = False, Optional idEscola As Integer = 0) As Boolean
        Dim scv As New EnsinoBasico.HorariosService
        scv.GravarActividadesAtuaisDaTurmaParaOIntervaloEstipulado(pksHorarios, dataInicio, dataFim, pkTurma,
                                                                   semanasAlternadas, substituir, anoLectivo,
                                                                   userName, IP, app, copiarHorasExtra, idEscola)
        Return True
    End Function

    Private Function CopiarEventosTurmaProfissional(pkTurma As Integer, pksHorarios As List(Of Integer),
                                                    substituir As Boolean,
                                                    dataInicio As Date, dataFim As Date, semanasAlternadas As Boolean,
                                                    anoLectivo As Integer,
                                                    userName As String, IP As String, VerificarCronograma As Boolean, SumariosPorHoraInicioFim As Boolean, Optional copiarHorasExtra As Boolean = False, Optional idEscola As Integer = 0) _
        As Boolean
        If Not SubSistema.TemProfissional(False) Then
            Return False
        End If

        Dim scv As New BriteRix.DAL.HorariosService
        ' The professional copy is done by the semester service, which is given a context built
        ' from the user name and IP.
        SemestresProfissional.HorarioService.GravarActividadesAtuaisDaTurmaParaOIntervaloEstipulado(pksHorarios, dataInicio, dataFim, pkTurma,
                                                                  semanasAlternadas, substituir, anoLectivo,
                                                                  SumariosPorHoraInicioFim, userName, IP,
                                                                  EnsinoBasico.UtilService.BuildBySubSonic(userName, IP, 50), copiarHorasExtra, idEscola)
        Return True
    End Function

    #End Region

#End Region

#Region "ConverteParaDTOHorarioDocenteConjunto"

    ''' <summary>
    ''' Each schedule type is wrapped in this grouped type, so status and id lookup are written only
    ''' once per modality.
    ''' </summary>
    Private Function ConverteParaDTOHorarioDocenteConjunto(schedule As DTOHorario) As DTOHorarioDocenteConjunto
        Return New DTOHorarioDocenteConjunto(schedule)
    End Function

    Private Function ConverteParaDTOHorarioDocenteConjunto(schedule As DTOHorarioDocente) As DTOHorarioDocenteConjunto
        Return New DTOHorarioDocenteConjunto(schedule)
    End Function

#End Region

End Class
End Namespace
