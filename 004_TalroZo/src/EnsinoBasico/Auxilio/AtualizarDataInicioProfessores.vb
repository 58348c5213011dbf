' Resets the start date of every active teacher assignment in a school year to one date,
' optionally also for the Profissional level, saving only records that change. Each pass gets
' assignment keys by joining up to the class's school year, loads each record by key, sets Inicio
' and saves it through one shared connection. Every visited record is kept with its old and new
' date, and the whole list is logged as JSON in one call at the end.
Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports BriteRix
Imports ServiceStack.Text
Imports ServiceStack
Imports SubSonic

Namespace EnsinoBasico.Auxilio
	Public Class AtualizarDataInicioProfessores
		Const GUID As String = "785151D4-2888-414A-AE82-66CA82C59A7B"

		Public Shared Sub Run(anoLetivo As Integer, dataInicio As DateTime, user As String, ip As String, AtualizarProfissional As Boolean)
			Dim logs = New LogService(user, ip)

            ' Holds one entry per visited assignment from both passes; it is logged only after all
            ' saves, so an exception from any Save ends the run with nothing logged.
            Dim alteracoes As New List(Of AlteracaoDaInicio)
            Dim db = UtilService.BuildBySubSonic(user, ip, 50)
			' Joins OfertaProfessor through OfertaTurno and OfertaCurricular to Turma so only
			' active assignments of classes in anoLetivo match; Distinct keeps each key once.
			Dim ofertasProfessores = DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaProfessor.Columns.Pk_OfertaProfessor) _
									  .From(DALENSINOBASICO.OfertaProfessor.Schema) _
									  .InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn) _
									  .InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn) _
									  .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn) _
									  .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
									  .And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsEqualTo(1) _
									  .ExecuteDataSet.Tables(0).Distinct(DALENSINOBASICO.OfertaProfessor.Columns.Pk_OfertaProfessor)


			For Each oId In ofertasProfessores
				Dim op = New DALENSINOBASICO.OfertaProfessor(oId)
                alteracoes.Add(New AlteracaoDaInicio With {.DataAnterior = op.Inicio, .NovaData = dataInicio, .IDOfertaProfessor = op.Pk_OfertaProfessor, .NivelEnsino = ""})
                op.Inicio = dataInicio

				' A record whose Inicio already equals dataInicio is not dirty and is not saved,
				' though its entry was still added above.
				If op.IsDirty Then
					op.Save(db)
				End If
			Next

			If (AtualizarProfissional) Then

                Dim ofertasProfessoresProf = DAL.DB.Select(DAL.ProfessorTurno.Columns.Pk_ProfessorTurno) _
                                  .From(DAL.ProfessorTurno.Schema) _
                                  .InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.ProfessorTurno.Fk_OfertaTurnoColumn) _
                                  .InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                                  .InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn) _
                                  .Where(DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                  .And(DAL.ProfessorTurno.Columns.Activo).IsEqualTo(1) _
                                  .ExecuteDataSet.Tables(0).Distinct(DAL.ProfessorTurno.Columns.Pk_ProfessorTurno)
                For Each oId In ofertasProfessoresProf
                    Dim op = New DAL.ProfessorTurno(oId)
                    ' IDOfertaProfessor holds a ProfessorTurno key here; NivelEnsino
                    ' "Profissional" sets these entries apart from the first pass's empty-level
                    ' ones.
                    alteracoes.Add(New AlteracaoDaInicio With {.DataAnterior = op.Inicio, .NovaData = dataInicio, .IDOfertaProfessor = op.Pk_ProfessorTurno, .NivelEnsino = "Profissional"})
                    op.Inicio = dataInicio

                    If op.IsDirty Then
                        op.Save(db)
                    End If
                Next
            End If
            logs.SetLog(GUID, alteracoes.ToJson, Nothing, "")
		End Sub

    End Class
    Public Class AlteracaoDaInicio
        Public Property DataAnterior As Date
        Public Property NovaData As Date
        Public Property IDOfertaProfessor As Integer
        Public Property NivelEnsino As String
    End Class
End Namespace
