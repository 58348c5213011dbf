' Loads one week's timetable, either for a teacher or for a class. Both public functions take the
' Monday and Saturday from the dates returned by UtilService.DaDatasSemana and query that range. A
' teacher's regular entries are always loaded. Professional entries are appended only when
' SubSistema.TemProfissional(False) is true. Each entry is tagged with its modality.
Imports TalroZo.DALDTOs

Namespace ReagendarAulas
	Public Class ReagendamentoAulasCarregamentoHorarioHelper
		Public Shared Function CarregarHorario(pkProfessor As Integer, monday As DateTime, anoLetivo As Integer) As List(Of DTOHorarioDocenteConjunto)
			Dim utilS As New TalroZo.GLOBAL_.UtilService
			Dim datasSemana = utilS.DaDatasSemana(monday, False)
			' Overwrites the incoming date with the Monday found in the returned week. First
			' throws if there is no Monday or no Saturday.
			monday = datasSemana.Where(Function(x) x.DayOfWeek = DayOfWeek.Monday).First
			Dim saturday = datasSemana.Where(Function(x) x.DayOfWeek = DayOfWeek.Saturday).First
			Dim s As New GLOBAL_.ExportacaoMISIService

			Dim res As New List(Of DTOHorarioDocenteConjunto)
			res.AddRange(CarregarHorarioRegular(pkProfessor, monday, saturday))

			If SubSistema.TemProfissional(False) Then
				res.AddRange(CarregarHorarioProfissional(pkProfessor, datasSemana, anoLetivo))
			End If
			Return res
		End Function

		Public Shared Function CarregarHorarioTurma(idTurma As Integer, monday As Date, anoLetivo As Integer, modalidadeDeEnsino As ModalidadeDeEnsino) As List(Of DTOHorario)
			Dim utilS As New TalroZo.GLOBAL_.UtilService
			Dim datasSemana = utilS.DaDatasSemana(monday, False)
			monday = datasSemana.Where(Function(x) x.DayOfWeek = DayOfWeek.Monday).First
			Dim saturday = datasSemana.Where(Function(x) x.DayOfWeek = DayOfWeek.Saturday).First
			Dim s As New GLOBAL_.ExportacaoMISIService

			Dim res As New List(Of DTOHorario)

			' Any modality other than Profissional goes to the regular view, which is called
			' explicitly with Regular.
			If modalidadeDeEnsino = Global.TalroZo.ModalidadeDeEnsino.Profissional Then
				Dim o As New TalroZo.Profissional.ViewModel.HorarioView()
				res = o.Get_HorarioTurma(idTurma, monday, saturday, anoLetivo)
			Else
				Dim o As New TalroZo.ViewModel.HorarioView()
				res = o.Get_HorarioTurma(idTurma, monday, saturday, Global.TalroZo.ModalidadeDeEnsino.Regular)
			End If
			Return res
		End Function

		Private Shared Function CarregarHorarioRegular(pkProfessor As Integer, monday As DateTime, saturday As Date) As List(Of DTOHorarioDocenteConjunto)
			Dim o As New TalroZo.EnsinoBasico.HorariosService()
			Dim s = o.Get_HorarioDocenteConjuntoAgrupado(pkProfessor, monday, saturday)
			' The tag lets callers tell regular entries from professional ones after the two lists
			' are merged.
			s.ForEach(Sub(x) x.ModalidadeDeEnsino = Global.TalroZo.ModalidadeDeEnsino.Regular)

			Return s
		End Function

		Private Shared Function CarregarHorarioProfissional(pkProfessor As Integer, dias As IEnumerable(Of DateTime), anoLetivo As Integer) As List(Of DTOHorarioDocenteConjunto)
			Dim res As New List(Of DTOHorarioDocenteConjunto)
			' Returns an empty list, not Nothing, when professional teaching is off.
			If Not SubSistema.TemProfissional(False) Then Return res

			Dim o As New BriteRix.DAL.HorariosService
			' The range runs from the earliest to the latest day of the week. Min and Max throw on
			' an empty sequence.
			Dim s = BriteRix.DAL.HorariosService.DaHorarioProfessorEntreDatas(pkProfessor, dias.Min(), dias.Max(), anoLetivo, BriteRix.DAL.UtilService.GetSumariosPorHoraInicioFim())
			' Fields with no professional counterpart are passed as empty strings or 0. The tempo
			' letivo id and the Profissional modality are set afterwards.
			s.ToList.ForEach(Sub(x) res.Add(New DTOHorarioDocenteConjunto(x.PKHorario, x.Dia, x.HoraInicio, x.HoraTermo, x.NumeroTurno, "", pkProfessor, x.FK_Turma, x.FK_Disciplina, x.FK_GrupoOpcaoDisciplinar, 0, x.FK_Sala, x.Disciplina, x.Sala, x.FK_Turno, x.FK_OfertaCurricular, "", x.Turma, x.Ano, 0, x.DisciplinaExtenso, 0) With {.IDTempoLetivo = x.FK_TempoLetivo, .ModalidadeDeEnsino = Global.TalroZo.ModalidadeDeEnsino.Profissional}))
			Return res
		End Function
	End Class
End Namespace
