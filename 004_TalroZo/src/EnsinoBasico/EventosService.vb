' Builds one list of calendar events for a class, teacher or student over a date range, drawing on
' several sources. DaEventos picks builders by event kind: absences, behaviour, agenda,
' notifications, meeting summons, or enrolment changes. Each builder queries its own data and, for
' agenda, also an HTTP endpoint. Each builder looks up names for all its ids in batches, then
' turns every row into a DTOEvento with a text description. A zero id argument means "no filter"
' throughout, and no state is shared between calls because each builder creates its own helper
' services. Results are merged and sorted once at the end of DaEventos.
Imports System.Xml.Serialization
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports Newtonsoft.Json
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
''' <summary>
''' Read-only event aggregation; it has no fields, so instances carry no state between calls.
''' </summary>
Public Class EventosService

#Region "Eventos"

    ''' <summary>
    ''' Dispatches on tipo to the matching builders and sorts what they return. Arguments a builder
    ''' does not take are ignored for that kind. For example, only the absence query uses
    ''' anoLectivo, and it is not referenced inside the SQL text.
    ''' </summary>
    Public Function DaEventos(pkProfessor As Integer, pkTurma As Integer, tipo As ClassesEventos, dataInicio As Date, dataTermo As Date, pkAluno As Int32, pkMatrizCurricular As Int32, anoLectivo As Int32, tipoFalta As Int32) As List(Of DALDTOs.DTOEvento)
        Dim l As New List(Of DALDTOs.DTOEvento)

        ' Absences come from two places: regular class absences for the class, and support-lesson
        ' absences registered by the given teacher.
        If tipo = ClassesEventos.Falta Then

            l.AddRange(DaListaFaltas(pkTurma, dataInicio, dataTermo, pkAluno, pkMatrizCurricular, anoLectivo, tipoFalta))

            l.AddRange(DaListaFaltasApoio(pkProfessor, dataInicio, dataTermo, pkAluno, pkMatrizCurricular))

        ElseIf tipo = ClassesEventos.Comportamento Then
            l.AddRange(DaListaComportamentos(pkTurma, dataInicio, dataTermo, pkAluno, pkMatrizCurricular))
        ElseIf tipo = ClassesEventos.Agenda Then
            l.AddRange(DaAgenda(pkTurma, dataInicio, dataTermo, pkMatrizCurricular))
        ElseIf tipo = ClassesEventos.Notificacoes Then
            l.AddRange(DaNotificacoes(dataInicio, dataTermo, pkProfessor))
        ElseIf tipo = ClassesEventos.Convocatoria Then
            l.AddRange(DaNotificacoesDaReuniaoDirectorTurma(dataInicio, dataTermo, pkTurma))
        ElseIf tipo = ClassesEventos.EstadoMatricula Then
            ' Enrolment state changes come from both the enrolment-level situation and the
            ' per-line situation, so one student can appear in both lists.
            l.AddRange(DaEstadoMatriculaAlunos(dataInicio, dataTermo, pkAluno, pkTurma))
            l.AddRange(DaEstadoMatriculaAlunosSecundario(dataInicio, dataTermo, pkAluno, pkTurma))
        ElseIf tipo = ClassesEventos.Justificacao Then

            ' These kinds produce no events; returning here skips the sort, which is harmless for
            ' an empty list.
            Return l

        ElseIf tipo = ClassesEventos.PedidoReuniao Then

            Return l

        Else

            ' Any other kind means "all kinds": each enum value is fed back through this method
            ' and the per-kind results are concatenated.
            For Each t As ClassesEventos In [Enum].GetValues(GetType(ClassesEventos))
                l.AddRange(DaEventos(pkProfessor, pkTurma, t, dataInicio, dataTermo, pkAluno, pkMatrizCurricular, anoLectivo, tipoFalta))
            Next

        End If

        ' The builders' own ORDER BY clauses only order each source separately, so this sort is
        ' what interleaves the merged sources by date and time.
        l.Sort(New BriteRix.DALDTOs.ComparadorDTOEventoDecrescenteDataTempo)

        Return l

    End Function

	''' <summary>
	''' Absence events for one class in the date range. Each event is a single absence, annotated
	''' with the student's running totals per absence type and colour-coded by the enrolment's
	''' absence percentage.
	''' </summary>
	Private Function DaListaFaltas(pkTurma As Integer, dataInicio As Date, dataTermo As Date, pkAluno As Int32, pkMatrizCurricular As Int32, anoLectivo As Int32, tipoFalta As Int32) As List(Of DALDTOs.DTOEvento)

		Dim achei As New List(Of DALDTOs.DTOEvento)

		Dim Util As New GLOBAL_.UtilService

		' The joins go from absence to enrolment line, shift offer, curricular offer, curriculum
		' matrix, enrolment, subject and class. The class filter is therefore applied through the
		' curricular offer, not through the enrolment.
		Dim sqlText As String = "SELECT DISTINCT " & Matricula.Columns.Fk_Aluno & " AS Fk_Aluno, " &
			Matricula.Columns.Pk_Matricula & " AS Pk_Matricula, " &
			Disciplina.Columns.NomeExtenso & " AS NomeExtenso, " &
			MatriculaFaltum.Pk_MatriculaFaltaColumn.QualifiedName & " Pk_MatriculaFalta, " &
			MatriculaFaltum.DataFaltaColumn.QualifiedName & " DataFalta, " &
			LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " Fk_Matricula, " &
			MatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName & " Fk_LinhaMatricula, " &
			MatriculaFaltum.Fk_TipoFaltaColumn.QualifiedName & " Fk_TipoFalta, " &
			MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " Pk_Disciplina, " &
			MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular, " &
			MatriculaFaltum.HoraInicioColumn.QualifiedName & " HoraInicio, " &
			MatriculaFaltum.HoraTermoColumn.QualifiedName & " HoraTermo, " &
			OfertaCurricular.Columns.MaximoFaltas & " MaximoFaltas, " &
			Turma.Columns.Fk_Ano & " Fk_Ano " &
			"FROM " & Tables.MatriculaFaltum & " " &
			"JOIN " & Tables.LinhaMatricula & " ON " & MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula & " " &
			"JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno & " " &
			"JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular & " " &
			"JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " " &
			"JOIN " & Tables.Matricula & " ON " & LinhaMatricula.Columns.Fk_Matricula & " = " & Matricula.Columns.Pk_Matricula & " " &
			"JOIN " & Tables.Disciplina & " ON " & MatrizCurricular.Columns.Fk_Disciplina & " = " & Disciplina.Columns.Pk_Disciplina & " " &
			"JOIN " & Tables.Turma & " ON " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & Turma.Columns.Pk_Turma & " " &
			"LEFT JOIN " & Tables.ProfessorSumario & " ON " & MatriculaFaltum.Columns.DataFalta & " = " & ProfessorSumario.Columns.DataSumario & " AND " & MatriculaFaltum.HoraInicioColumn.QualifiedName & " = " & ProfessorSumario.HoraInicioColumn.QualifiedName & " " &
			"WHERE " & Util.SQLIsBetweenParam(MatriculaFaltum.Columns.DataFalta, "dataInicio", "dataTermo") & " AND " & Turma.Columns.Pk_Turma & " = @pkTurma "


		' Optional filters are appended only when set; all parameters are still passed below, so
		' unused ones just have no placeholder in the text.
		If pkAluno > 0 Then sqlText &= " AND " & Matricula.Columns.Fk_Aluno & " = @pkAluno "
		If pkMatrizCurricular > 0 Then sqlText &= " AND " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = @pkMatrizCurricular "
		If tipoFalta <> 0 Then sqlText &= " AND " & MatriculaFaltum.Columns.Fk_TipoFalta & " = @tipoFalta "

		sqlText &= " ORDER BY " & MatriculaFaltum.Columns.DataFalta & " DESC, " & MatriculaFaltum.HoraInicioColumn.QualifiedName & " DESC"

		' Both bounds are passed as date-only values, dropping any time of day the caller
		' supplied.
		Dim attendanceTableResult = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlText, SQL.Parameter(Of Date)("dataInicio", dataInicio.Date), SQL.Parameter(Of Date)("dataTermo", dataTermo.Date), SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("pkAluno", pkAluno), SQL.Parameter("pkMatrizCurricular", pkMatrizCurricular), SQL.Parameter("tipoFalta", tipoFalta))

		' Distinct ids are collected once so names and absence-type letters are resolved in
		' batches rather than per row.
		Dim lstStudentsIds = attendanceTableResult.Distinct("Fk_Aluno")
		Dim lstDisciplinesIds = attendanceTableResult.Distinct("Pk_Disciplina")

		Dim studentsHash = UtilService.DaIdentAlunos(lstStudentsIds)

		Dim lstTipoFalta = attendanceTableResult.Distinct("Fk_TipoFalta")
		Dim tipoFaltaH = UtilService.HashTipoFalta(lstTipoFalta)

		' Second query for the totals: every absence of the same students in the same subjects for
		' this class, with no date filter. The counts in the description therefore cover all
		' recorded dates, not just the requested range.
		Dim sqlMapa As String = DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno", MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina", LinhaMatricula.Columns.Fk_Matricula, MatriculaFaltum.Columns.Fk_TipoFalta & " Fk_TipoFalta", MatriculaFaltum.Columns.DataFalta & " DataFalta", MatriculaFaltum.Columns.HoraInicio & " HoraInicio", MatriculaFaltum.Columns.HoraTermo & " HoraTermo").
			From(MatriculaFaltum.Schema).InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).BuildSqlStatement() & " WHERE " & Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma " &
			" AND " & Matricula.Columns.Fk_Aluno & " IN " & GLOBAL_.UtilService.BuildIN(lstStudentsIds, "") & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " IN " & GLOBAL_.UtilService.BuildIN(lstDisciplinesIds, "")

		Dim mapaTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlMapa, SQL.Parameter("pkTurma", pkTurma))

		Dim cargaDisciplinas = (New CurriculosServiceNovoLayout).DaListaCargaHoraria(pkTurma)

		Dim util2 As New UtilService

		' Remembers absence ids already turned into events so a repeated Pk_MatriculaFalta in the
		' result produces only one event.
		Dim processed = New List(Of Int32)

		' Absence percentage per enrolment for the class, looked up below by Pk_Matricula to
		' choose the importance.
		Dim percentagemDeFaltasPorAluno = (New MatriculaService).Get_PercentagemFaltas(pkTurma, pkMatrizCurricular)

		Dim attendanceLabel = ClassesEventos.Falta.GetDescription

		For Each row As DataRow In attendanceTableResult.Rows

			Dim attendanceId = CInt(row("Pk_MatriculaFalta"))

			If processed.Contains(attendanceId) Then Continue For

			processed.Add(attendanceId)

			Dim studentName = studentsHash(row.Try("Fk_Aluno", 0)).Nome

			Dim horaInicio = row.Try(Of String)("HoraInicio", "")
			Dim horaTermo = row.Try(Of String)("HoraTermo", "")

			' Example: "08:30 - 09:20 - <label> - <student> - <subject> (<type letter>)"; the
			' running totals are appended afterwards.
			Dim description = String.Format("{0} - {1} - {2} - {3} - {4} ({5})", horaInicio, horaTermo, attendanceLabel, studentName, row.Try("NomeExtenso"), tipoFaltaH(row.Try("Fk_TipoFalta", 0)).Letra)

			' Filters the totals table in memory with DataTable.Select on the same student and
			' subject as the current absence.
			Dim filteredMapaByAluno = mapaTable.Select("Fk_Aluno = " & row.Try("Fk_Aluno", 0) & " AND Fk_Disciplina = " & row.Try("Pk_Disciplina", 0))

			' Counts by absence type id; the ids 1, 4, 2 and 3 are written below with the suffixes
			' I, J, M and D in that order.
			Dim totalFaltas = filteredMapaByAluno.Where(Function(x) x.Try("Fk_TipoFalta", 0) = 1).Count
			Dim totalFaltasAtrasos = filteredMapaByAluno.Where(Function(x) x.Try("Fk_TipoFalta", 0) = 4).Count
			Dim totalFaltasJustificadas = filteredMapaByAluno.Where(Function(x) x.Try("Fk_TipoFalta", 0) = 2).Count
			Dim totalFaltasMaioridade = filteredMapaByAluno.Where(Function(x) x.Try("Fk_TipoFalta", 0) = 3).Count
			Dim maximoDeFaltas = row.Try("MaximoFaltas", 0)

			' Example: with three rows of type 1, one of type 4, none of type 2, two of type 3 and
			' MaximoFaltas 10, this appends " (3I - 1J - 0M - 2D - 10MX)".
			description &= " (" & totalFaltas & "I - " & totalFaltasAtrasos & "J - " & totalFaltasJustificadas & "M - " & totalFaltasMaioridade & "D - " & maximoDeFaltas & "MX)"

			Dim importancia As ImportanciaEventos = ImportanciaEventos.Normal

			Dim percentagemFaltasAluno = percentagemDeFaltasPorAluno.Try(row.Try("Pk_Matricula", 0), 0)
			' A value from 50 up to below 100 gives Importante, and 100 or more gives MuitoImportante.
			' Values below 50 stay Normal.
			If percentagemFaltasAluno >= 50 AndAlso percentagemFaltasAluno < 100 Then '50% do máx de faltas do aluno
				importancia = ImportanciaEventos.Importante
			ElseIf percentagemFaltasAluno >= 100 Then '100% do máx de faltas do aluno
				importancia = ImportanciaEventos.MuitoImportante
			End If

			' The row's absence date becomes the event date, and the start and end times are
			' repeated on the event so the final sort can order events within a day.
			achei.Add(New DALDTOs.DTOEvento(CDate(row("DataFalta")), description, ClassesEventos.Falta, New List(Of String), importancia, horaInicio, horaTermo))
		Next

		Return achei
	End Function

	''' <summary>
	''' Behaviour events, delegated to the behaviour service and reformatted as DTOEvento.
	''' </summary>
	Private Function DaListaComportamentos(pkTurma As Integer, dataInicio As Date, dataTermo As Date, pkAluno As Int32, pkMatrizCurricular As Int32) As List(Of DALDTOs.DTOEvento)

		Dim achei As New List(Of DALDTOs.DTOEvento)

		Dim Util As New GLOBAL_.UtilService

		Dim pkDisciplina As Integer = 0

		' The behaviour service filters by subject, not by curriculum matrix, so the matrix record
		' is loaded to get its subject. A zero subject is passed when no matrix is given.
		If pkMatrizCurricular > 0 Then

			Dim mx As New MatrizCurricular(pkMatrizCurricular)
			pkDisciplina = mx.Fk_Disciplina
		End If
		Dim serviceComp As New GLOBAL_.ComportamentoAlunoService
		Dim L = serviceComp.GetComportamentosAluno(AppItem.Profissional, pkTurma, pkAluno, pkDisciplina, dataInicio, dataTermo)

		Dim eventName = ClassesEventos.Comportamento.GetDescription()

		For Each c In L
			' Example: "10:00 - 10:50 - <label> - <student> - Grau 2 - <subject>".
			Dim d As String = c.HoraInicio & " - " & c.HoraTermo & " - " & eventName & " - " & c.AlunoNome & " - Grau " & c.Grau & " - " & c.Nome_Disciplina
			' The behaviour text itself is carried as the event's only detail line rather than in
			' the description.
			Dim list As New List(Of String)({c.Comportamento})
			achei.Add(New DALDTOs.DTOEvento(c.Data, d, ClassesEventos.Comportamento, list, ImportanciaEventos.Normal, c.HoraInicio, c.HoraTermo))
		Next


		Return achei
	End Function

	''' <summary>
	''' Agenda events: teacher agenda entries from the database, plus activities read from the
	''' assessments endpoint when one is configured.
	''' </summary>
	Private Function DaAgenda(pkTurma As Integer, dataInicio As Date, dataTermo As Date, pkMatrizCurricular As Int32) As List(Of DALDTOs.DTOEvento)

		Dim achei As New List(Of DALDTOs.DTOEvento)

		Dim Util As New GLOBAL_.UtilService

		Dim sqlText As String = "SELECT DISTINCT " & ProfessorAgenda.Columns.Fk_Professor & " AS Fk_Professor, " &
			ProfessorAgenda.Columns.Descricao & " AS Descricao, " &
			Disciplina.Columns.NomeExtenso & " AS NomeExtenso, " &
			ProfessorAgenda.Columns.HoraInicio & " HoraInicio, " &
			ProfessorAgenda.Columns.HoraTermo & " HoraTermo, " &
			ProfessorAgenda.Columns.Data & " AS Data " &
			"FROM " & Tables.ProfessorAgenda & " " &
			"JOIN " & Tables.Disciplina & " ON " & ProfessorAgenda.Columns.Fk_Disciplina & " = " & Disciplina.Columns.Pk_Disciplina & " " &
			"JOIN " & Tables.MatrizCurricular & " ON " & Disciplina.Columns.Pk_Disciplina & " = " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " " &
			"WHERE " & Util.SQLIsBetweenParam(ProfessorAgenda.Columns.Data, "dataInicio", "dataTermo") & " AND " & Matricula.Columns.Fk_Turma & " = @pkTurma "

		If pkMatrizCurricular > 0 Then sqlText &= " AND " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = @pkMatrizCurricular "

		sqlText &= " ORDER BY " & ProfessorAgenda.Columns.Data & " DESC, " & ProfessorAgenda.Columns.HoraInicio & " DESC"

		Dim eventName = ClassesEventos.Agenda.GetDescription

		' The DataTable is disposed after its rows have been turned into events; the remote call
		' below does not depend on it.
		Using dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlText, SQL.Parameter(Of Date)("dataInicio", dataInicio.Date), SQL.Parameter(Of Date)("dataTermo", dataTermo.Date), SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("pkMatrizCurricular", pkMatrizCurricular))

			For Each row As DataRow In dt.Rows

				Dim horaInicio = row.Try(Of String)("HoraInicio", "")
				Dim horaTermo = row.Try(Of String)("HoraTermo", "")

				' Example: "14:00 - 15:00 - <label> - <agenda description>".
				Dim l = horaInicio & " - " & horaTermo & " - " & eventName & " - " & row.Try("Descricao")

				achei.Add(New DALDTOs.DTOEvento(CDate(row("Data")), l, ClassesEventos.Agenda, New List(Of String), ImportanciaEventos.Normal, horaInicio, horaTermo))
			Next
		End Using

		' Any exception while reaching or reading the endpoint is caught and dropped, so the
		' database agenda entries are still returned.
		Try
			Dim urlEndPoint = (New ApiEndPoint).Get(AppItem.Avaliacoes)

			' An empty endpoint address means the remote source is skipped entirely.
			If (urlEndPoint <> "") Then
				Dim rsClient = New RestSharp.RestClient(urlEndPoint)

				Dim rsRequest = New RestSharp.RestRequest("api/classactivities/{programa}/{classId}")
				rsRequest.AddUrlSegment("programa", AppItem.Profissional.GetDescription())
				rsRequest.AddUrlSegment("classId", pkTurma.ToString())
				' The request is authenticated with an application key header produced for this
				' app calling the assessments app.
				rsRequest.AddHeader("RequestAppKey", galnevex.endpoint.api.LigacoesAutoService.GetMyKeyToSend(AppItem.Profissional, AppItem.Avaliacoes))

				' RestSharp deserializes the JSON body into StudentActivities; Data is Nothing
				' when the body could not be mapped, which is checked next.
				Dim result = rsClient.Execute(Of List(Of StudentActivities))(rsRequest).Data
				If result IsNot Nothing Then
					For Each el In result
						For Each date_ In el.lDatas
							' The request carries no dates, so the returned activity dates are
							' filtered to the requested range here.
							If Not date_.data.IsBetween(dataInicio, dataTermo) Then Continue For
							achei.Add(New DALDTOs.DTOEvento(date_.data, "Atividade PAA: " & el.NomeAtividade, ClassesEventos.Agenda, New List(Of String), ImportanciaEventos.Normal, date_.inicio, date_.termo))
						Next
					Next
				End If
			End If
		Catch ex As Exception

		End Try


		Return achei
	End Function

	''' <summary>
	''' Shape of the JSON returned by the class-activities endpoint; property names must match the
	''' response fields for deserialization to fill them.
	''' </summary>
	Public Class StudentActivities
		Public Property processo As String
		Public Property anoLetivo As Integer
		Public Property NomeAtividade As String
		Public Property IDAtividade As Integer

		''' <summary>
		''' Each activity can occur on several dates, and each occurrence becomes its own agenda
		''' event.
		''' </summary>
		Public Property lDatas As List(Of Data)

		Public Class Data
			Public Property data As DateTime
			Public Property inicio As String
			Public Property termo As String
		End Class
	End Class

    ''' <summary>
    ''' Teacher notifications from the identity database that are not deleted by the sender or the
    ''' recipient, within the date range.
    ''' </summary>
    Private Function DaNotificacoes(dataInicio As Date, dataTermo As Date, idProfessor As Int32) As List(Of DALDTOs.DTOEvento)

        Dim l As New List(Of DALDTOs.DTOEvento)

        Dim Util As New GLOBAL_.UtilService

        Dim sqlText As String = DALIDENT.DB.Select("DISTINCT " & DALIDENT.NotificacaoProfessor.Columns.Fk_ProfessorProfissional & " Fk_ProfessorProfissional",
                                                    DALIDENT.NotificacaoProfessor.Columns.Fk_ProfessorAlunos & " Fk_ProfessorAlunos",
                                                    DALIDENT.NotificacaoProfessor.Columns.Assunto & " Assunto",
                                                    DALIDENT.NotificacaoProfessor.Columns.Notificacao & " Notificacao",
                                                    DALIDENT.NotificacaoProfessor.Columns.Data & " Data").
            From(DALIDENT.NotificacaoProfessor.Schema).BuildSqlStatement() &
            " WHERE " & Util.SQLIsBetweenParam(DALIDENT.NotificacaoProfessor.Columns.Data, "dataInicio", "dataTermo") & " AND " & DALIDENT.NotificacaoProfessor.Columns.Apagado & " = 0" &
            " AND " & DALIDENT.NotificacaoProfessor.Columns.ApagadoDestinatario & " = 0"

        ' With a teacher id, notifications match whether that teacher is the recipient or the
        ' sender in the Alunos columns. Without one, every non-deleted notification in range is
        ' returned.
        If idProfessor > 0 Then
            sqlText &= " AND (" & DALIDENT.NotificacaoProfessor.Columns.Fk_ProfessorDestinatarioAlunos & " = @idProfessor " & " OR " & DALIDENT.NotificacaoProfessor.Columns.Fk_ProfessorAlunos & " = @idProfessor)"
        End If

        Using dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, sqlText,
                                     SQL.Parameter(Of DateTime)("dataInicio", dataInicio.Date),
                                     SQL.Parameter(Of DateTime)("dataTermo", dataTermo.Date),
                                     SQL.Parameter("idProfessor", idProfessor))

            ' Teacher ids from both sender columns are merged so one batch lookup covers whichever
            ' column is filled on each row.
            Dim lnotificationProf = dt.Distinct("Fk_ProfessorProfissional")
            Dim lnotificationAlunosProf = dt.Distinct("Fk_ProfessorAlunos")
            Dim idsProfessores = lnotificationProf.Concat(lnotificationAlunosProf)
            Dim hashTeachers = UtilService.DaIdentProfs(idsProfessores.ToList)
            For Each row As DataRow In dt.Rows
                Dim idProf = row.Try("Fk_ProfessorProfissional", 0)
                Dim idAlunosProf = row.Try("Fk_ProfessorAlunos", 0)
                Dim assunto = row.Try(Of String)("Assunto", "")
                Dim notificacao = row.Try(Of String)("Notificacao", "")
                ' The Alunos sender takes precedence; the professional sender is used only when
                ' the Alunos id is 0.
                Dim Profname = hashTeachers.Item(If(idAlunosProf = 0, idProf, idAlunosProf)).Nome

                Dim d As String = "Notificação - " & Profname & " - " & assunto

                ' A missing date falls back to a fixed early date, and the notification body is
                ' carried as the event's single detail line.
                l.Add(New DALDTOs.DTOEvento(row.Try(Of DateTime)("Data", New Date(1900, 1, 1)), d, ClassesEventos.Notificacoes, New List(Of String)({notificacao}), ImportanciaEventos.Normal, "", ""))
            Next
        End Using

        Return l
    End Function

    ''' <summary>
    ''' Meeting summons for a class: minutes linked to the class through the link table, with date
    ''' within range, each listed with its other attendees.
    ''' </summary>
    Private Function DaNotificacoesDaReuniaoDirectorTurma(dataInicio As Date, dataTermo As Date, fkturma As Int32) As List(Of DALDTOs.DTOEvento)

        Dim eventos As New List(Of DALDTOs.DTOEvento)

        Dim Util As New GLOBAL_.UtilService


        Using dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, DB.Select(EquipaPedagogicaActa.Columns.Fk_Presidente & " Fk_Presidente",
                                                                             EquipaPedagogicaActa.Columns.Fk_Secretario & " Fk_Secretario",
                                                                             EquipaPedagogicaActa.Columns.Data & " Data",
                                                                             EquipaPedagogicaActa.Columns.Hora & " Hora",
                                                                             EquipaPedagogicaActa.Columns.Fk_Sala & " Fk_Sala",
                                                                             EquipaPedagogicaActa.Columns.Pk_EquipaPedagogicaActas & " Pk_EquipaPedagogicaActas",
                                                                             Turma.Columns.Designacao & " Designacao", Turma.Columns.Fk_Ano & " Fk_Ano").
                                                                             From(EquipaPedagogicaActa.Schema).
                                                                             InnerJoin(EquipaPedagogicaActasTurma.Fk_EquipaPedagogicaActasColumn, EquipaPedagogicaActa.Pk_EquipaPedagogicaActasColumn).
                                                                             InnerJoin(Turma.Pk_TurmaColumn, EquipaPedagogicaActasTurma.Fk_TurmaColumn).
                                                                BuildSqlStatement() & " WHERE " & EquipaPedagogicaActasTurma.Fk_TurmaColumn.QualifiedName & " = @fkturma " &
                                                                " AND " & Util.SQLIsBetweenParam(EquipaPedagogicaActa.Columns.Data, "dataInicio", "dataTermo"),
                                                                 SQL.Parameter("fkturma", fkturma),
                                                                 SQL.Parameter(Of Date)("dataInicio", dataInicio.Date), SQL.Parameter(Of Date)("dataTermo", dataTermo.Date))
            ' Other attendees for all returned meetings are fetched in one query, ordered by
            ' teacher then subject. The per-meeting filter below keeps that order.
            Dim c As EquipaPedagogicaActasOutrosElementoCollection = DB.Select().From(EquipaPedagogicaActasOutrosElemento.Schema).Where(EquipaPedagogicaActasOutrosElemento.Columns.Fk_EquipaPedagogicaActas).In(
                    dt.Distinct("Pk_EquipaPedagogicaActas")).OrderAsc(EquipaPedagogicaActasOutrosElemento.Columns.Professor).OrderAsc(EquipaPedagogicaActasOutrosElemento.Columns.Disciplina).ExecuteAsCollection(Of EquipaPedagogicaActasOutrosElementoCollection)()
            ' Chair and secretary ids share one teacher lookup, and year and room names are
            ' resolved in their own batches.
            Dim lList = dt.Distinct("Fk_Presidente").Concat(dt.Distinct("Fk_Secretario")).ToList
            Dim prosHash = UtilService.DaIdentProfs(lList)
            Dim anosHash = UtilService.HashNomeAnoEscolar(dt.Distinct("Fk_Ano"))
            Dim salasHash = UtilService.HashSala(dt.Distinct("Fk_Sala"))
            For Each row As DataRow In dt.Rows
                Dim present = prosHash(row.Try("Fk_Presidente", 0))
                Dim secretary = prosHash(row.Try("Fk_Secretario", 0))
                Dim ano = anosHash(row.Try("Fk_Ano", 0))
                Dim sala = salasHash(row.Try("Fk_Sala", 0))
                Dim outrosList = New List(Of String)
                Dim idEqui As Int32 = row.Try("Pk_EquipaPedagogicaActas", 0)
                For Each outro In c.Where(Function(x) x.Fk_EquipaPedagogicaActas = idEqui)
                    outrosList.Add(outro.Professor & " - " & outro.Disciplina)
                Next
                ' Example: "Convocatória - <year short name> <class designation> - Presidente:
                ' <name> - Secretário: <name> - Sala: <room> às <time>", with the attendees as
                ' detail lines.
                eventos.Add(New DALDTOs.DTOEvento(row.Try(Of DateTime)("Data", New Date(1900, 1, 1)), "Convocatória - " & ano.NomeAbreviadoParaTurma & " " & row.Try("Designacao") & " - Presidente: " & present.Nome & " - Secretário: " & secretary.Nome & " - Sala: " & sala.Abreviatura & " às " & row.Try(Of String)("Hora", ""), ClassesEventos.Convocatoria, outrosList, ImportanciaEventos.Normal, "", ""))
            Next
        End Using
        Return eventos
    End Function

    ''' <summary>
    ''' Enrolment-level situation changes with situation ids 2 or 3 dated within the range. The
    ''' bounds are passed as given, not truncated to dates as in the SQL-text builders.
    ''' </summary>
    Private Function DaEstadoMatriculaAlunos(datainicio As Date, datatermo As Date, pkAluno As Integer, pkturma As Integer) As List(Of DALDTOs.DTOEvento)
        Dim salt As New List(Of DALDTOs.DTOEvento)
        Dim situacoes As Integer() = {2, 3}
        ' The class and student filters are added only when their ids are positive.
        Dim q As SubSonic.SqlQuery = DB.Select().From(Matricula.Schema).Where(Matricula.Columns.DataSituacaoDaMatricula).IsBetweenAnd(datainicio, datatermo).And(Matricula.Columns.Fk_SituacaoDaMatricula).In(situacoes)
        If pkAluno > 0 Then q.And(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno)
        If pkturma > 0 Then q.And(Matricula.Columns.Fk_Turma).IsEqualTo(pkturma)

        Dim m As MatriculaCollection = q.ExecuteAsCollection(Of MatriculaCollection)
        Dim hashsituacao = UtilService.HashSituacao(situacoes.ToList)
        Dim hash = UtilService.DaIdentAlunos(m.Select(Function(x) x.Fk_Aluno).ToList)

        ' Walks students in name order and emits each one's enrolments. A student id missing from
        ' the name lookup produces no events, because the loop runs over the lookup, not over the
        ' enrolments.
        For Each el In hash.OrderBy(Function(x) x.Value.Nome)
            For Each el2 In m.Where(Function(x) x.Fk_Aluno = el.Key)
                salt.Add(New DALDTOs.DTOEvento(el2.DataSituacaoDaMatricula, hashsituacao.Item(el2.Fk_SituacaoDaMatricula).Descricao & " - " & el.Value.Nome, ClassesEventos.EstadoMatricula, New List(Of String), ImportanciaEventos.Normal, "", ""))
            Next
        Next

        Return salt

    End Function

    ''' <summary>
    ''' Per-line situation changes with situation 2 dated within the range. Each changed line is
    ''' reported with its subject name.
    ''' </summary>
    Private Function DaEstadoMatriculaAlunosSecundario(datainicio As Date, datatermo As Date, pkAluno As Integer, pkturma As Integer) As List(Of DALDTOs.DTOEvento)
        Dim salt As New List(Of DALDTOs.DTOEvento)
        Dim Util As New GLOBAL_.UtilService

        Dim sqlText As String = DB.Select(Matricula.Columns.Fk_Aluno,
                           LinhaMatricula.Columns.DataSituacao,
                           LinhaMatricula.Columns.Fk_SituacaoMatricula,
                           OfertaCurricular.Columns.Fk_MatrizCurricular).
                 From(Matricula.Schema).
                 InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                 InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                 InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).BuildSqlStatement

        sqlText &= " WHERE (" & Util.SQLIsBetweenParam(LinhaMatricula.Columns.DataSituacao, "@datainicio", "@datatermo") & ")"
        sqlText &= " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " = 2 "

        ' The class filter goes through the curricular offer of the line, so only lines offered to
        ' that class are included.
        If pkturma > 0 Then sqlText &= " And " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkturma "
        If pkAluno > 0 Then sqlText &= " AND " & Matricula.Columns.Fk_Aluno & " = @pkAluno "
        Dim at As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlText, SQL.Parameter(Of Date)("datainicio", datainicio.Date), SQL.Parameter(Of Date)("datatermo", datatermo.Date),
                                    SQL.Parameter("pkturma", pkturma), SQL.Parameter("pkAluno", pkAluno))

        Dim hashsituacao = UtilService.HashSituacao(New List(Of Integer)({2}))
        ' Distinct student ids are read by column name and resolved to names in one batch.
        Dim listAlunos As List(Of Integer) = at.Distinct(Matricula.Columns.Fk_Aluno)
        Dim hashAlunos = UtilService.DaIdentAlunos(listAlunos)
        Dim d As New List(Of Integer)
        For Each Avalal In hashAlunos.OrderBy(Function(x) x.Value.Nome)

            ' A zero key is skipped so rows without a valid student produce no event.
            If Avalal.Key = 0 Then Continue For
            Dim pk As Integer = Avalal.Key
            Dim dtrow As DataRow() = at.Select(Matricula.Columns.Fk_Aluno & " = " & pk)
            For Each row In dtrow
                ' The value read is the curriculum matrix id, used to load the matrix and then its
                ' subject; both are loaded once per row.
                Dim FK_OfertaCurricular As Integer = CInt(row(OfertaCurricular.Columns.Fk_MatrizCurricular))
                Dim nmc As MatrizCurricular = New MatrizCurricular(FK_OfertaCurricular)
                Dim nd As New Disciplina(nmc.Fk_Disciplina)
                Dim disdesc As String = nd.NomeExtenso

                ' Subject option group ids 25, 26 and 43 append (LI), (LII) and (LIII) to the
                ' subject name; any other group leaves the name unchanged.
                Select Case nmc.Fk_GrupoOpcaoDisciplinar

                    Case 25 '="Li"
                        disdesc &= " (LI) "
                    Case 26 '="LII"
                        disdesc &= " (LII) "
                    Case 43 '="LIII"
                        disdesc &= " (LIII) "
                    Case Else

                End Select
                ' Example: "<subject> (LI) (<situation>) - <student>". Without a group suffix the
                ' situation follows the name directly, as in "<subject>(<situation>) - <student>".
                salt.Add(New DALDTOs.DTOEvento(row.Try(Of DateTime)(LinhaMatricula.Columns.DataSituacao, New Date(1900, 1, 1)), disdesc & "(" & hashsituacao.Item(row.Try(LinhaMatricula.Columns.Fk_SituacaoMatricula, 0)).Descricao & ")" & " - " & Avalal.Value.Nome, ClassesEventos.EstadoMatricula, New List(Of String), ImportanciaEventos.Normal, "", ""))
            Next
        Next

        Return salt

    End Function

    ''' <summary>
    ''' Support-lesson absences recorded for the given teacher, filtered in memory by student and
    ''' subject. Each absence is annotated with the student's per-type totals.
    ''' </summary>
    Private Function DaListaFaltasApoio(pkProfessor As Integer, dataInicio As Date, dataTermo As Date, pkAluno As Int32, pkMatrizCurricular As Int32) As List(Of DALDTOs.DTOEvento)

        Dim achei As New List(Of DALDTOs.DTOEvento)

        Dim apoioservice As New ApoiosService
        Dim faltas = apoioservice.GetFaltasApoio(pkProfessor, dataInicio, dataTermo)

        ' The student filter is applied after the fetch because the support service only takes the
        ' teacher and date range.
        If pkAluno > 0 Then faltas.RemoveAll(Function(x) x.FK_Aluno <> pkAluno)
        Dim alunoHash = UtilService.DaIdentAlunos(faltas.Select(Function(x) x.FK_Aluno))
        Dim Hashdis = UtilService.HashDisciplinas(faltas.Select(Function(x) x.FK_Disciplina))
        ' The matrix is reduced to its subject, because support absences carry a subject id rather
        ' than a matrix id.
        If pkMatrizCurricular > 0 Then

            Dim mat As New MatrizCurricular(pkMatrizCurricular)
            faltas.RemoveAll(Function(x) x.FK_Disciplina <> mat.Fk_Disciplina)

        End If
        ' All absence types are loaded so every type appears in each summary, including those with
        ' a count of zero.
        Dim tipoFaltas As DALMISI.TipoFaltumCollection = New DALMISI.TipoFaltumCollection().Load

        Dim hashComment As New Dictionary(Of Integer, String)
        ' The summary per student counts only the absences left after filtering, so it reflects
        ' this date range and subject. Example with two types lettered A and B: "3A - 0B".
        For Each faltasAluno In alunoHash
            Dim faltass = faltas.Where(Function(x) x.FK_Aluno = faltasAluno.Key)
            Dim LF As New List(Of String)
            For Each tipoF In tipoFaltas
                Dim tipof1 = tipoF
                Dim kk = faltass.Where(Function(x) x.FK_TipoFalta = tipof1.Pk_TipoFalta)
                LF.Add(kk.Count & tipoF.Letra)
            Next
            hashComment(faltasAluno.Key) = String.Join(" - ", LF)
        Next

        Dim eventName = ClassesEventos.Falta.GetDescription()

        For Each f In faltas
            Dim alunoNome = alunoHash(f.FK_Aluno).Nome
            Dim disciplina = Hashdis(f.FK_Disciplina).NomeExtenso
            Dim tipoF = tipoFaltas.FirstOrDefault(Function(x) x.Pk_TipoFalta = f.FK_TipoFalta)
            ' Example: "10:00 - 10:50 - <label> - <student> - Aula de Apoio de <subject> (<Letra>)
            ' (<summary>)".
            Dim d As String = String.Join(" - ", {f.HoraInicio, f.HoraTermo, eventName, alunoNome, "Aula de Apoio de " & disciplina & " (" & tipoF.Letra & ") (" & hashComment(f.FK_Aluno) & ")"})
            achei.Add(New DALDTOs.DTOEvento(f.Data, d, ClassesEventos.Falta, New List(Of String), ImportanciaEventos.Normal, f.HoraInicio, f.HoraTermo))
        Next

        Return achei
    End Function

#End Region

End Class

End Namespace
