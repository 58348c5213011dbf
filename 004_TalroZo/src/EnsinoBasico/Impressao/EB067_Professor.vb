' Builds a teacher's weekly timetable as a DataTable with an hours column and one column per
' weekday from Monday to Saturday. Listar gathers the teacher's entries for the date range, adds
' professional-subsystem entries when that subsystem is active, and drops entries whose times are
' not valid hours. It then hands the list to one of two layouts. GetHorario builds a fixed grid of
' distinct time slots, via ConstroiListaTempos and ListarGrelhaComTempos, and drops grouped events
' into matching cells. GetHorario_Novo adds one row per entry instead. ListarEventoParaCelula
' turns the entries of each cell into HTML-encoded markup.
Imports System.Runtime.CompilerServices
Imports i9.Services
Imports MilaLia.Core.Extensions
Imports MilaLia.Profissional
Imports MilaLia.Profissional.Extensions
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports SubSonic
Imports System.Net

Namespace EnsinoBasico.Impressao
	Public Class EB067_Professor
		''' <summary>
		''' Gap in minutes between consecutive slots at or above which ConstroiListaTempos inserts
		''' an empty slot into the grid.
		''' </summary>
		Private Const INTERVALO_MIN_PARA_FAZER_REGISTO_VAZIO_NO_HORARIO As Integer = 30

		Private Structure Tempo
			Public Property HoraInicio As String
			Public Property HoraTermo As String
		End Structure

		Public Function Listar(_pkDocente As Integer, _monday As Date, _saturday As Date, anolectivo As Integer,
													 ProfissionalSumariosPorHoraInicioFim As Boolean,
													 profissionalAnoCurricular123 As Boolean,
													 novaVersaoHorario As Boolean) As DataTable

			Dim serviceHorarios = New HorariosService

			Dim util As New UtilService

			Dim horario As List(Of DTOHorarioDocente) = serviceHorarios.Get_HorarioDocente(_pkDocente, _monday,
																							   _saturday)

			If SubSistema.TemProfissional(False) Then
				Dim horarioProfissional = BriteRix.DAL.HorariosService.DaHorarioProfessorEntreDatas(
					_pkDocente, _monday, _saturday, anolectivo,
					ProfissionalSumariosPorHoraInicioFim)

				' Grouping by year means the display name of the year is resolved once per group
				' and then shared by every converted entry in it.
				For Each gAno In horarioProfissional.GroupBy(Function(x) x.Ano)
					Dim ano = EB183.GetNomeAnoProfissional(gAno.First().Ano, profissionalAnoCurricular123)

					For Each item In gAno
						horario.Add(New DTOHorarioDocente(
							0, item.Dia, item.HoraInicio, item.HoraTermo,
							item.NumeroTurno,
							"",
							_pkDocente,
							item.FK_Turma,
							item.FK_Disciplina, 0, 0, 0,
							item.Disciplina, item.Sala, item.FK_Turno, 0, "",
							item.Turma,
							ano, 0, item.Professor, item.DisciplinaExtenso, 0)
						)
					Next
				Next
			End If

			' Invalid times must be removed before ConstroiListaTempos, because that method parses
			' slot times with Date.Parse.
			horario.RemoveAll(Function(x) (Not util.EHora(x.HoraInicio) OrElse Not util.EHora(x.HoraTermo)))
			Dim tempos As List(Of Tempo) = ConstroiListaTempos(horario)
			tempos.RemoveAll(Function(x) (Not util.EHora(x.HoraInicio) OrElse Not util.EHora(x.HoraTermo)))

			' Only the grid layout uses the slot list; the new layout works from the entries
			' alone.
			Return If(novaVersaoHorario, GetHorario_Novo(horario), GetHorario(tempos, horario))

		End Function

		Private Function GetHorario(tempos As List(Of Tempo), horario As List(Of DTOHorarioDocente)) As DataTable

			Using horarios As DataTable = ListarGrelhaComTempos(tempos)
				Dim preenchimentoTabela As New Dictionary(Of Tuple(Of Integer, Integer), List(Of DTOHorarioDocente))
				' Sunday is skipped because the table has no Sunday column; each other DayOfWeek
				' value (Monday = 1 to Saturday = 6) equals its column index, since column 0 is
				' Horas.
				For Each diaSemana As DayOfWeek In [Enum].GetValues(GetType(DayOfWeek))
					If diaSemana = DayOfWeek.Sunday Then
						Continue For
					End If

					For Each registo In horario.Where(Function(x) x.Dia.DayOfWeek = diaSemana)
						Dim tempo = registo
						' The row index is the position of the entry's exact start/end pair in the
						' slot list, which matches the row order created by ListarGrelhaComTempos.
						Dim indexTempo = tempos.FindIndex(Function(x) ((x.HoraInicio = tempo.HoraInicio AndAlso x.HoraTermo = tempo.HoraTermo)))

						' Keying by (day, slot) collects every entry that shares a cell, so that
						' overlapping classes are rendered together in one cell.
						Dim chaveDicionario = Tuple.Create(CType(diaSemana, Integer), indexTempo)
						If Not preenchimentoTabela.ContainsKey(chaveDicionario) Then
							preenchimentoTabela.Item(chaveDicionario) = New List(Of DTOHorarioDocente)
						End If
						Dim evento = preenchimentoTabela.Item(chaveDicionario)
						evento.Add(registo)
						preenchimentoTabela.Item(chaveDicionario) = evento
					Next
				Next

				For Each eventoCelula In preenchimentoTabela
					horarios.Rows(eventoCelula.Key.Item2)(eventoCelula.Key.Item1) = _
						ListarEventoParaCelula(eventoCelula.Value, False)
				Next
				horarios.AcceptChanges()

				Return horarios
			End Using

		End Function

		Private Function GetHorario_Novo(horario As List(Of DTOHorarioDocente)) As DataTable

			Using horarios As New DataTable()
				horarios.Columns.Add("Horas", GetType(String))
				For i As Integer = 2 To 6
					horarios.Columns.Add("Disciplina_" & i & "Feira", GetType(String))
				Next

				horarios.Columns.Add("Disciplina_Sabado", GetType(String))
				horarios.AcceptChanges()


				Dim preenchimentoTabela As New Dictionary(Of Tuple(Of Integer, Integer), List(Of DTOHorario))
				For Each diaSemana As DayOfWeek In [Enum].GetValues(GetType(DayOfWeek))
					If diaSemana = DayOfWeek.Sunday Then
						Continue For
					End If

					Dim index = 0
					Dim registos = horario.Where(Function(x) x.Dia.DayOfWeek = diaSemana)
					For Each registo In registos
						Dim current = registo

						Dim row = horarios.Rows.Add(current.HoraInicio & " - " & current.HoraTermo)
						' Each entry gets its own row, so two classes at the same hour on
						' different days appear on separate rows.
						row(diaSemana) = ListarEventoParaCelula({registo}.ToList(), True)

						index = index + 1
					Next
				Next

				horarios.AcceptChanges()

				Return horarios
			End Using

		End Function

		Private Function ConstroiListaTempos(horario As IEnumerable(Of DTOHorarioDocente)) As List(Of Tempo)

			' Distinct compares the Tempo structures by value, so repeated start/end pairs
			' collapse to one slot; the ordering compares the time strings as text.
			Dim temposUnicos = (From n In horario
								Where Not n.HoraInicio.Trim = "" AndAlso Not n.HoraTermo.Trim = ""
								Order By n.HoraInicio, n.HoraTermo
								Select New Tempo With {.HoraInicio = n.HoraInicio, .HoraTermo = n.HoraTermo}).Distinct().ToList()

			' Starting at the second-to-last slot and walking backwards means an insertion at i +
			' 1 never shifts a slot that is still to be visited; with fewer than two slots the
			' loop does not run.
			Dim total = temposUnicos.Count - 2
			For i As Integer = total To 0 Step -1
				Dim tempo = temposUnicos(i)
				Dim proximoTempo = temposUnicos(i + 1)

				' For example, 10:00-10:45 followed by 11:30-12:15 gives a 45-minute gap, so an
				' empty 10:45-11:30 slot is inserted between them.
				If DateDiff(DateInterval.Minute, Date.Parse(tempo.HoraTermo), Date.Parse(proximoTempo.HoraInicio)) >= INTERVALO_MIN_PARA_FAZER_REGISTO_VAZIO_NO_HORARIO Then
					temposUnicos.Insert(i + 1, New Tempo With {.HoraInicio = tempo.HoraTermo, .HoraTermo = proximoTempo.HoraInicio})
				End If
			Next

			Return temposUnicos

		End Function

		Private Function ListarGrelhaComTempos(tempos As IEnumerable(Of Tempo)) As DataTable
			Dim horarios = New DataTable()
			horarios.Columns.Add("Horas", GetType(String))
			For i As Integer = 2 To 6
				horarios.Columns.Add("Disciplina_" & i & "Feira", GetType(String))
			Next
			horarios.Columns.Add("Disciplina_Sabado", GetType(String))
			horarios.AcceptChanges()

			For Each tempo In tempos
				' Each slot becomes a row whose only filled column is its "start - end" label; the
				' day cells are filled later by GetHorario.
				horarios.Rows.Add("{0} - {1}".FormatWith(tempo.HoraInicio, tempo.HoraTermo))
			Next
			horarios.AcceptChanges()

			Return horarios
		End Function

		Private Function ListarEventoParaCelula(eventos As IEnumerable(Of DTOHorarioDocente), novaVersaoHorario As Boolean) As String
			If novaVersaoHorario Then
				' New layout: every event shows its own time range above its bold cell text, and
				' all events are wrapped in one div.
				Dim template As String = "<div>{0}</div>"
				Dim separador = ""

				Dim cellTexts = (From x In eventos Select String.Format(
				 "<span align='left'>{0}</span><div align='left'><b>{1}</b></div>",
				 (x.HoraInicio & " - " & x.HoraTermo),
				WebUtility.HtmlEncode(x.BuildCelula(True))))

				Return String.Format(template, String.Join(separador, cellTexts))
			Else
				Dim separador = ""

				' Old layout: one left-aligned paragraph per event, with the cell text
				' HTML-encoded so that it cannot inject markup.
				Dim cellTexts = (From x In eventos Select "<p align='left'>{0}</p>".FormatWith(WebUtility.HtmlEncode(x.Celula())))

				Return String.Join(separador, cellTexts)
			End If
		End Function
	End Class
End Namespace
