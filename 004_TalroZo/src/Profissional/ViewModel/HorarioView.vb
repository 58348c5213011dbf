' Reads and writes timetable cells for professional-track classes, and does nothing or returns an
' empty list whenever SubSistema.TemProfissional() is false. The read methods fetch raw horario
' rows, either for a class over a date range or by cell keys, through the DAL HorariosService.
' They then merge rows that share day, hours, discipline, shift, option group and discipline type
' into one DTO, whose Agrupado list holds one entry per source row and teacher. The save, swap and
' delete methods fetch the lessons of the affected cells before changing them. After the change
' they hand those lessons to ImportacaoHorasExtraService.AcompanharAulasProfissional.
Imports Utils.Horario
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Shared.Enums
Imports TalroZo.EnsinoBasico
Imports TalroZo.Pessoal

Namespace Profissional.ViewModel

    Public Class HorarioView

#Region " Read "

        ''' <summary>
        ''' A zero class or school year returns an empty list without querying. Both dates are cut
        ''' to midnight, and the hour-based summaries flag comes from UtilService.
        ''' </summary>
        Public Function Get_HorarioTurma(pkTurma As Integer, dataInicio As Date, dataTermo As Date, anoLetivo As Integer) As List(Of DALDTOs.DTOHorario)

            If (pkTurma = 0) OrElse (anoLetivo = 0) Then Return New List(Of DALDTOs.DTOHorario)
            If Not SubSistema.TemProfissional() Then Return New List(Of DALDTOs.DTOHorario)

            Dim horario = BriteRix.DAL.HorariosService.DaHorarioTurmaEntreDatas(pkTurma, dataInicio.Date, dataTermo.Date, anoLetivo, BriteRix.DAL.UtilService.GetSumariosPorHoraInicioFim)

            Return Get_HorarioTurma_Common(horario)

        End Function

        ''' <summary>
        ''' Associa a tabela de nomes de professores aos horários.
        ''' </summary>
        ''' <param name="pksHorarios">Horários a serem adaptados.</param>
        Public Function Get_HorarioTurma(pksHorarios As IEnumerable(Of Integer), SumariosPorHoraInicioFim As Boolean) As List(Of DALDTOs.DTOHorario)
            ' Keeps the older two-argument signature by passing True for
            ' soProfessoresQueLeccionam.
            Return Get_HorarioTurma(pksHorarios, SumariosPorHoraInicioFim, True)
        End Function

        ''' <summary>
        ''' Associa a tabela de nomes de professores aos horários.
        ''' </summary>
        ''' <param name="pksHorarios">Horários a serem adaptados.</param>
        Public Function Get_HorarioTurma(pksHorarios As IEnumerable(Of Integer), SumariosPorHoraInicioFim As Boolean, soProfessoresQueLeccionam As Boolean) As List(Of DALDTOs.DTOHorario)

            ' An empty key set short-circuits before the subsystem check and the DAL call.
            If Not pksHorarios.HasItems Then Return New List(Of DALDTOs.DTOHorario)()
            If Not SubSistema.TemProfissional() Then Return New List(Of DALDTOs.DTOHorario)

            Dim horario = BriteRix.DAL.HorariosService.DaHorariosPelosPKs(pksHorarios, SumariosPorHoraInicioFim, soProfessoresQueLeccionam)

            Return Get_HorarioTurma_Common(horario)

        End Function

        Private Function Get_HorarioTurma_Common(horario As IEnumerable(Of Object)) As List(Of DALDTOs.DTOHorario)

            If Not horario.HasItems Then Return New List(Of DALDTOs.DTOHorario)
            If Not SubSistema.TemProfissional() Then Return New List(Of DALDTOs.DTOHorario)

            ' Reads AnoCurricular123 from the configuration row whose Fk_Escola is 1. The overload
            ' below then uses it when building class names.
            Dim AnoCurricular123 = (New BriteRix.DAL.Configuracao(BriteRix.DAL.Configuracao.Columns.Fk_Escola, 1)).AnoCurricular123

            Return Get_HorarioTurma_Common(horario, AnoCurricular123)

        End Function

        Private Function Get_HorarioTurma_Common(horario As IEnumerable(Of Object), AnoCurricular123 As Boolean) As List(Of DALDTOs.DTOHorario)

            If Not horario.HasItems Then Return New List(Of DALDTOs.DTOHorario)
            If Not SubSistema.TemProfissional() Then Return New List(Of DALDTOs.DTOHorario)

            ' Every item must be a HorarioInovarAlunos. Otherwise the Cast fails when ToList
            ' enumerates it.
            Dim horarioLista = horario.Cast(Of BriteRix.DAL.HorariosService.HorarioInovarAlunos).ToList

            ' A composite string key collapses rows for the same lesson into one DTO.
            Dim retorno = New Dictionary(Of String, DALDTOs.DTOHorario)

            ' Teacher and class name lookups are built once for the whole batch rather than per
            ' row. An id missing from either lookup gives an empty name through Try.
            Dim nomesP = UtilService.HashNomesProfessores(horarioLista.Select(Function(x) x.FK_Professor))
            Dim dicNomeTurmas = UtilService.HashNomesTurmasProfissional(horarioLista.Select(Function(h) h.FK_Turma).Distinct.ToList, True, AnoCurricular123, " ")

            For Each h In horarioLista

                Dim nomeTurma = dicNomeTurmas.Try(h.FK_Turma, "")
                Dim nomeProf = nomesP.Try(h.FK_Professor, "")

                Dim ActividadeAula = New DALDTOs.DTOHorario(h.PKHorario, h.Dia, h.HoraInicio, h.HoraTermo, h.NumeroTurno, "", h.FK_Professor, h.FK_Turma, h.FK_Disciplina, h.FK_GrupoOpcaoDisciplinar, 0, h.FK_Sala, h.Disciplina, h.Sala, h.FK_Turno, h.FK_OfertaCurricular, nomeProf, "", h.Disciplina, 0, h.Ano, nomeTurma, AppItem.FiltrosAlunosPortalAgregacao, False, 0, False, modalidadeEnsino:=ModalidadeDeEnsino.Profissional)
                ActividadeAula.IDTempoLetivo = h.FK_TempoLetivo

                ' For example, two rows with the same day, 08:30–09:20, discipline, shift and
                ' option group but different FK_Professor build the same key. The second row
                ' therefore only adds a teacher to the first row's DTO.
                Dim kRetorno = String.Join("#", ActividadeAula.Dia.To_ddmmyyyy_ZeroPadded, ActividadeAula.HoraInicio, ActividadeAula.HoraTermo, ActividadeAula.FK_Disciplina, ActividadeAula.NumeroTurno, ActividadeAula.FK_GrupoOpcaoDisciplinar, ActividadeAula.FK_TipoDisciplina)

                ' The first row with a key supplies all the DTO fields, and later rows with that
                ' key keep only their PK and teacher.
                If Not retorno.ContainsKey(kRetorno) Then
                    retorno(kRetorno) = ActividadeAula
                End If

                ' The first row is appended here too, so Agrupado ends with one entry per merged
                ' row.
                retorno(kRetorno).Agrupado.Add(New DALDTOs.DTOHorarioAgrupado(ActividadeAula.PK_Horario, ActividadeAula.FK_Professor, 0, nomeProf))

            Next

            Return retorno.Values.ToList

        End Function

#End Region

#Region " Write "

        ''' <summary>
        ''' Teachers flagged Eliminar are ignored. If none remain, the whole cell is deleted with a
        ''' log description instead of being saved.
        ''' </summary>
        Public Sub Save_HorarioTurma(horario As DALDTOs.DTOHorario, anoLectivo As Integer, SumariosPorHoraInicioFim As Boolean, user As String, ip As String, UtilizadorLOG As String)

            If Not SubSistema.TemProfissional() Then Return

            Dim idsProfessoresSelecionados = (From x In horario.Agrupado Where x.Eliminar = False Select x.FK_Professor).ToList

            If idsProfessoresSelecionados.Count = 0 Then
                Del_Cells({horario.PK_Horario}, user, ip, "Inovar Alunos: Utilizador retirou todos os professores que leccionavam a aula do dia {0} da turma {1} com o PK {2}.".FormatWith(horario.Dia, horario.FK_Turma, horario.PK_Horario))
                Exit Sub
            End If

            ' Lessons are fetched before GravarCelula runs, so the follow-up call sees the cell's
            ' state before the write.
            Dim aulasTask = GLOBAL_.Profissional.ProfissionalHorariosService.GetAulasDasCelulas({horario.PK_Horario})

            GravarCelula(horario, idsProfessoresSelecionados, anoLectivo, SumariosPorHoraInicioFim, UtilizadorLOG)

            ImportacaoHorasExtraService.AcompanharAulasProfissional(aulasTask, UtilService.BuildBySubSonic(user, ip, 50))

        End Sub

        ''' <summary>
        ''' Writes one cell as a DTOHorarioDatas with a single detail that carries the kept
        ''' teachers. It then saves per-teacher shift data for shift-split cells.
        ''' </summary>
        Private Sub GravarCelula(horario As DALDTOs.DTOHorario, lPKProfessores As List(Of Integer), anoLectivo As Integer, SumariosPorHoraInicioFim As Boolean, UtilizadorLOG As String)

            Dim hservice = New BriteRix.DAL.HorariosService
            Dim webService = New BriteRix.DAL.ProfessorWebServise
            Dim horarioDatas As New BriteRix.DALDTOs.DTOHorarioDatas
            Dim PodeGravar = False

            Dim HoraInicio = horario.HoraInicio
            Dim HoraTermo = horario.HoraTermo

            horarioDatas.Data = horario.Dia.Date

            horarioDatas.DetalhesHorario = {New BriteRix.DALDTOs.DTOHorarioDatasDetalhes(horario.PK_Horario, horario.FK_OfertaTurno, horario.Disciplina, horario.FK_Sala, horario.Sala, horario.FK_OfertaCurricular, lPKProfessores, HoraInicio, HoraTermo)}.ToList


            ' Teaching periods defined for this school year and class are used to map the cell's
            ' hours to period numbers.
            Dim lListaTempos As List(Of BriteRix.DALDTOs.DTOTemposLectivos) = (New BriteRix.DAL.AnoLectivoService).DaListaTemposLectivosByAnoLectivo(anoLectivo, horario.FK_Turma)

            ' In hour-based summary mode the cell is written once, using period number 1 and its
            ' own start and end times.
            If SumariosPorHoraInicioFim Then
                hservice.CriarDisciplinaSenaoExistir(horarioDatas, horario.FK_Turma, 1, HoraInicio, HoraTermo, SumariosPorHoraInicioFim, UtilizadorLOG)
                PodeGravar = True
            Else
                ' Otherwise every period lying entirely inside the cell's range is written. For
                ' example, a cell from 08:30 to 10:10 with periods 08:30–09:20 and 09:20–10:10
                ' yields two items and two writes.
                Dim items = (From t In lListaTempos Where t.HoraInicio >= HoraInicio AndAlso t.HoraTermo <= HoraTermo Select New kl(Of Integer, String, String)(t.Tempo, t.HoraInicio, t.HoraTermo)).Distinct.ToList

                ' When no period fits the range and the cell already exists, the period number
                ' stored for that cell is used, with the cell's own hours.
                If Not items.HasItems Then
                    If horario.PK_Horario <> 0 Then
                        Dim numTempo = GLOBAL_.Profissional.ProfissionalHorariosService.GetTempoDoHorario(horario.PK_Horario)

                        items = (From t In lListaTempos Where t.Tempo = numTempo Select New kl(Of Integer, String, String)(t.Tempo, HoraInicio, HoraTermo)).Distinct.ToList
                    End If
                End If

                ' Without a resolved period nothing is written, and the caller gets an
                ' ArgumentException.
                If Not items.HasItems Then
                    Throw New ArgumentException("Não foi possível determinar o tempo letivo!")
                End If

                Dim first = True
                For Each i In items

                    If first Then
                        hservice.CriarDisciplinaSenaoExistir(horarioDatas, horario.FK_Turma, i.Tempo, i.hInicio, i.hTermo, SumariosPorHoraInicioFim, UtilizadorLOG)

                        ' After the first write, every detail's PK_HorarioDatas is set back to 0.
                        ' The remaining periods are then passed with 0 rather than any value the
                        ' first call left there.
                        horarioDatas.DetalhesHorario.ForEach(Sub(x) x.PK_HorarioDatas = 0)
                        first = False
                    Else
                        hservice.CriarDisciplinaSenaoExistir(horarioDatas, horario.FK_Turma, i.Tempo, i.hInicio, i.hTermo, SumariosPorHoraInicioFim, UtilizadorLOG)
                    End If

                Next
                PodeGravar = True
            End If

            ' Both branches above set PodeGravar, so this exit is reached only if they change.
            If Not PodeGravar Then Exit Sub

            For Each itemAgrupado In horario.Agrupado.Where(Function(x) x.Eliminar = False)

                ' Shift assignments are saved only when the cell belongs to a numbered shift,
                ' using each kept teacher's own Inicio and Termo.
                If horario.NumeroTurno <> 0 Then
                    webService.GravaProfessorTurnoWeb(horario.FK_OfertaCurricular, itemAgrupado.PK_ProfessorTurno, itemAgrupado.FK_Professor, horario.NumeroTurno, itemAgrupado.Inicio, itemAgrupado.Termo, True, UtilizadorLOG)
                End If

            Next

        End Sub

        ''' <summary>
        ''' Swaps two sets of cells. Each side's period id is turned into a period number and its
        ''' times into "HH:mm" strings, and lessons from both sides are collected before the change.
        ''' </summary>
        Public Sub PermutarEventos(pksOrigem As IEnumerable(Of Integer), inicioOrigem As DateTime, fimOrigem As DateTime, idTempoLetivoOrigem As Integer, salaOrigem As Integer, pksDestino As IEnumerable(Of Integer), inicioDestino As DateTime, fimDestino As DateTime, idTempoLetivoDestino As Integer, salaDestino As Integer, UtilizadorLOG As String)

            If Not SubSistema.TemProfissional() Then Return

            Dim numTempoOrigem = GLOBAL_.Profissional.ProfissionalAnoLectivoService.DaNumeroTempoLetivo(idTempoLetivoOrigem)
            Dim numTempoDestino = GLOBAL_.Profissional.ProfissionalAnoLectivoService.DaNumeroTempoLetivo(idTempoLetivoDestino)

            Dim pksOrigemList = pksOrigem.ToList
            Dim pksDestinoList = pksDestino.ToList

            Dim hService As New BriteRix.DAL.HorariosService

            Dim aulas = GLOBAL_.Profissional.ProfissionalHorariosService.GetAulasDasCelulas(pksOrigemList.Concat(pksDestinoList))

            hService.ChangeEvents(pksOrigemList, inicioOrigem.Date, numTempoOrigem, inicioOrigem.ToString("HH:mm"), fimOrigem.ToString("HH:mm"), salaOrigem, pksDestinoList, inicioDestino.Date, numTempoDestino, inicioDestino.ToString("HH:mm"), fimDestino.ToString("HH:mm"), salaDestino, UtilizadorLOG)

            ' Unlike the other write paths, this one passes UtilizadorLOG straight through instead
            ' of a context built from user and ip.
            ImportacaoHorasExtraService.AcompanharAulasProfissional(aulas, UtilizadorLOG)

        End Sub

        Public Sub Del_Cells(pksHorario As IEnumerable(Of Integer), user As String, ip As String, descricao As String)

            If Not SubSistema.TemProfissional() Then Return

            Dim hService As New BriteRix.DAL.HorariosService

            ' The keys are listed once, so the lesson lookup and the deletion work on the same
            ' sequence.
            Dim pkHorario = pksHorario.ToList

            Dim aulasTask = GLOBAL_.Profissional.ProfissionalHorariosService.GetAulasDasCelulas(pkHorario)

            hService.ApagaDisciplinaSeNaoChecked(pkHorario, user, ip, descricao)

            ImportacaoHorasExtraService.AcompanharAulasProfissional(aulasTask, UtilService.BuildBySubSonic(user, ip, 50))

        End Sub

#End Region

    End Class

End Namespace
