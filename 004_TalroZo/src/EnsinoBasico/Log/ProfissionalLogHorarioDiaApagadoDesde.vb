' Turns log rows whose type mentions deleting a schedule from a given date into display records
' for a professional's log query. The rows are selected with SQL built from the query's dates, and
' the class id is read out of each row's description. That id loads the class and its school year,
' whose names replace the id marker in the shown text.
Imports InovarDal.DALIDENT
Imports BriteRix.DAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Messaging
Imports InovarDal

Namespace EnsinoBasico.Log
	Public Class ProfissionalLogHorarioDiaApagadoDesde : Implements ILogType
		Public Function GetLog(ByVal query As API.Data) As System.Collections.Generic.IEnumerable(Of I) Implements ILogType.GetLog

			Dim logs As New List(Of I)

			If Not query.TemProfissional Then Return logs

			Dim textoSql As String = DB.Select().From(BriteRix.DAL.Log.Schema).BuildSqlStatement()
			textoSql += " Where (" & BriteRix.DAL.Log.Columns.Tipo & " like '%APAGOU HORARIO A PARTIR DE%') "
			' A year of 1900 or earlier counts as no date chosen, so that bound is left off.
			If query.DataDe.Year > 1900 Then
				textoSql += " AND " & BriteRix.DAL.Log.Columns.CreatedOn & " >= '" & query.DataDe.ToSqlDate() & "'"
			End If
			If query.DataAte.Year > 1900 Then
				textoSql += " AND " & BriteRix.DAL.Log.Columns.CreatedOn & " <= '" & query.DataAte.ToSqlDate() & "'"
			End If

			Dim rows As DataTable = SQL.Q(1, textoSql)

			For Each r As DataRow In rows.Rows
				Dim row As DataRow = r

				Dim descricao As String = row.Try(Of String)(BriteRix.DAL.Log.Columns.Descricao, "")

				' For a description "PKTurma: 42 de ...", pos is 0 + 9 = 9 and fim is 12, so the
				' substring is "42 " and pk becomes "42".
				Dim pos As Integer = descricao.ToLower().IndexOf("pkturma") + 9
				Dim fim As Integer = descricao.ToLower().IndexOf("de")
				Dim pk As String = descricao.Substring(pos, fim - pos).Replace(" ", "")


				Dim turmaId As Integer = 0
				Integer.TryParse(pk, turmaId)
				' Rows whose id does not parse, or parses as zero, are skipped.
				If turmaId = 0 Then Continue For

				Dim t As New BriteRix.DAL.Turma(turmaId)
				Dim a As New InovarDal.DALIDENT.NomeAnoEscolar(t.Fk_Ano)

				Dim registo As New HorarioDiaApagado.DTOLog
				registo.CreatedBy = row.Try(Of String)(BriteRix.DAL.Log.Columns.CreatedBy, "")
				registo.CreatedOn = row.Try(Of DateTime)(BriteRix.DAL.Log.Columns.CreatedOn, Nothing)
				registo.IP = row.Try(Of String)(BriteRix.DAL.Log.Columns.Ip, "")
				' The replace is case-sensitive, so only the exact "PKTurma:" text is swapped.
				registo.Data = descricao.Replace("PKTurma:", " o Horário da turma: Prof - " & a.Designacao & " " & t.Designacao)

				logs.Add(registo)

			Next r

			Return logs

		End Function

		''' <summary>
		''' Only a date range is offered as a filter, matching the two date bounds used above.
		''' </summary>
		Public ReadOnly Property Filters As API.Filtro()
			Get
				Return New API.Filtro() {
					API.Filtro.IntervaloDatas
				}
			End Get
		End Property
		Public ReadOnly Property LogType As API.Tipo
			Get
				Return API.Tipo.ApagaDiaHorario
			End Get
		End Property
	End Class
End Namespace
