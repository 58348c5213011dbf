' Keeps an Fct record and the grade row for discipline 502 of the same habilitation in step, and
' computes FCT grades. SaveFCT saves an Fct and then copies its nonzero grades into that row,
' while UpdateFCT copies them the other way. GetAnos gives, for levels 14 to 16, the latest school
' year in which the habilitation's student was enrolled.
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoSecundario
Public Class FCTService

	Public Shared Function GetFCT(idHab As Integer) As Fct

		Return New Fct(Fct.Columns.Fk_HabilitacoesSecundario, idHab)

	End Function

	Public Shared Sub SaveFCT(fct As Fct, user As String)
		' The user name is cut to at most 50 characters, and the grade row is updated only after
		' the Fct save.
		fct.Save(Left(user, 50))
		'Actualiza a tabela de disciplinas
		UpdateDisciplinaFCT(fct)
	End Sub

	Public Shared Function GetAnos(idHab As Integer) As Dictionary(Of Integer, Integer)
		Dim habilitacao As HabilitacoesSecundario = New HabilitacoesSecundario(idHab)
		Dim ciclos = {14, 15, 16} ' in
		Dim dt = GalmelioDal.DALENSINOBASICO.DB.Select(SubSonic.Aggregate.GroupBy(Matricula.Columns.Fk_Nivel, Matricula.Columns.Fk_Nivel),
													  SubSonic.Aggregate.Max(Turma.Columns.AnoLectivo, Turma.Columns.AnoLectivo)) _
			.From(Matricula.Schema) _
			.InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
			.Where(Matricula.Columns.Fk_Aluno).IsEqualTo(habilitacao.Fk_Aluno) _
			.And(Matricula.Columns.Fk_Nivel).In(ciclos) _
			.ExecuteDataSet().Tables(0)

		' Every level starts at 0, so a level with no enrolment still appears, with 0.
		Dim dic As Dictionary(Of Integer, Integer) = ciclos.ToDictionary(Function(k) k, Function(v) 0)

		For Each linha As DataRow In dt.Rows
			dic(linha.Try(Matricula.Columns.Fk_Nivel, 0)) = linha.Try(Turma.Columns.AnoLectivo, 0)
		Next
		Return dic

	End Function


	Public Shared Sub UpdateDisciplinaFCT(fct As Fct)
		Dim nota = GalmelioDal.DALIDENT.DB.Select() _
			.From(HabilitacoesSecundarioNota.Schema) _
			.Where(HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(502) _
			.And(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario).IsEqualTo(fct.Fk_HabilitacoesSecundario) _
			.ExecuteAsCollection(Of HabilitacoesSecundarioNotaCollection)().FirstOrDefault()

		' With no grade row for discipline 502, nothing is copied.
		If nota Is Nothing Then
			Return
		End If
		' Zero counts as no grade, so it never overwrites a stored value.
		If fct.FCT11 <> 0 Then
			nota.Nota11Ano = fct.FCT11
		End If
		If fct.FCT12 <> 0 Then
			nota.Nota12Ano = fct.FCT12
		End If
		If fct.FinalFCT <> 0 Then
			nota.NotaFinal = fct.FinalFCT
		End If

		nota.Save()

	End Sub

	Public Shared Sub UpdateFCT(d As HabilitacoesSecundarioNota)
		Dim registoFct = New Fct(Fct.Columns.Fk_HabilitacoesSecundario, d.Fk_HabilitacoesSecundario)
		' IsNumeric is checked before CInt so that non-numeric grades are skipped instead of
		' failing, and zeros are skipped as in UpdateDisciplinaFCT.
		If IsNumeric(d.Nota11Ano) AndAlso CInt(d.Nota11Ano) <> 0 Then
			registoFct.FCT11 = d.Nota11Ano
		End If
		If IsNumeric(d.Nota12Ano) AndAlso CInt(d.Nota12Ano) <> 0 Then
			registoFct.FCT12 = d.Nota12Ano
		End If
		If IsNumeric(d.NotaFinal) AndAlso CInt(d.NotaFinal) <> 0 Then
			registoFct.FinalFCT = d.NotaFinal
		End If
		registoFct.Save()
	End Sub

	Public Shared Function CalculaFCT(CE As Double, CI As Double) As Double

		' Weights 60/40, rounding halves away from zero: 15 and 12 give 9 + 4.8 = 13.8, so 14.
		Return Math.Round(CE * 0.6 + CI * 0.4, 0, MidpointRounding.AwayFromZero)

	End Function

	Public Shared Function CalculaFCTFinal(FCT1 As Double, NumHoras1 As Double, FCT2 As Double, NumHoras2 As Double) As Double

		'=ROUND(CALCULOS!N19*(CALCULOS!M19/280)+CALCULOS!AH19*(CALCULOS!AG19/280);0;2))
		Return Math.Round(FCT1 * NumHoras1 / 280 + FCT2 * NumHoras2 / 280, 0, MidpointRounding.AwayFromZero)

	End Function
End Class
End Namespace
