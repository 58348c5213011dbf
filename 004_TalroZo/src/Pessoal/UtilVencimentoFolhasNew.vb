' Builds and adjusts salary sheets for a school, year and month. The manual part offers either one
' generic entry, when the school's active year is flagged for a single sheet, or the links that
' have salary records that month. It then numbers one description per chosen entry and saves them
' through UtilVencimentosFolhas. The funding-source part lists a month's salaries whose FF differs
' from a given one, with employer contributions worked out separately for CGA and Social Security.
' It then moves chosen salaries to a new FF, records a history entry for each and has
' UtilVencimentosFolhas recalculate the sheets. A last routine subtracts and adds rubric values on
' existing sheet descriptions and recomputes each touched description's total from the database.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_.UtilService
Imports DAO = InovarDal.DALPESSOAL

Namespace Pessoal

''' <summary>
''' Holds no fields; each method creates its own DAO objects and helpers, so calls share no state
''' through the instance.
''' </summary>
Public Class UtilVencimentoFolhasNew

#Region "A - MANUAIS"

	''' <summary>
	''' Obtem os vinculos dos funcionários de uma escola, para um mês e ano,
	''' que não tenham já FOLHA GERADA
	''' <br></br>
	''' Retorna uma tupla com duas posições:
	''' <br></br>- 1ª posição: Indica se a 2ª posição retorna o texto UNICO ou os vinculos existentes
	''' <br></br>- 2ª posição: Dicionário: Chave = IDVinculo; Valor = Vinculo
	''' </summary>
	''' <param name="IDEscola"></param>
	''' <param name="Ano"></param>
	''' <param name="Mes"></param>
	Public Function GetVinculosParaNovaFolhaManual(IDEscola As Integer, Ano As Integer, Mes As Integer) As Tuple(Of Boolean, Dictionary(Of Integer, String))

		' Filters on school, calendar year and a non-zero Activo only, not on the month, so the
		' single-sheet flag applies to every month of that year.
		Dim dsVerifFolhaUnica As DataSet = DAO.DB.Select(DAO.VencimentosAnoMesActivo.Columns.FolhaVencimentosUnica) _
												.From(DAO.VencimentosAnoMesActivo.Schema) _
												.Where(DAO.VencimentosAnoMesActivo.Columns.Fk_Escola).IsEqualTo(IDEscola) _
												.And(DAO.VencimentosAnoMesActivo.Columns.AnoCivil).IsEqualTo(Ano) _
												.And(DAO.VencimentosAnoMesActivo.Columns.Activo).IsNotEqualTo(0) _
												.ExecuteDataSet()

		If dsVerifFolhaUnica.Tables(0).Rows.Count > 0 Then
			' Only the first matching row is read, and a missing flag counts as False, which falls
			' through to the per-link query below.
			Dim FolhasUnicas As Boolean = dsVerifFolhaUnica.Tables(0).Rows(0).Try("FolhaVencimentosUnica", False)

			If FolhasUnicas Then

				Dim dicTeste As New Dictionary(Of Integer, String)

				' Key 0 stands in for a link id, and it is what CreateFolhasVencimentosManuais
				' later stores as the link of the single description.
				dicTeste.Add(0, "Folha de Vencimentos")

				Return Tuple.Create(True, dicTeste)
			End If

		End If


		' Grouping on both the link id and its name yields one row per distinct link with salary
		' records for the school, year and month, sorted by link name.
		Dim dsVinculos As DataSet = DAO.DB.Select(New SubSonic.Aggregate(DAO.Vencimento.Fk_VinculoColumn, "IDVinculo", SubSonic.AggregateFunction.GroupBy),
											  New SubSonic.Aggregate(DAO.Me_Acesso.VinculoContinenteColumn, "Vinculo", SubSonic.AggregateFunction.GroupBy)) _
									.From(DAO.Vencimento.Schema) _
									.InnerJoin(DAO.Me_Acesso.Pk_MEAcessosColumn, DAO.Vencimento.Fk_VinculoColumn) _
									.Where(DAO.Vencimento.Columns.Fk_Escola).IsEqualTo(IDEscola) _
									.And(DAO.Vencimento.Columns.Ano).IsEqualTo(Ano) _
									.And(DAO.Vencimento.Columns.Mes).IsEqualTo(Mes) _
									.OrderAsc(DAO.Me_Acesso.Columns.VinculoContinente) _
									.ExecuteDataSet

		' False tells the caller that the dictionary holds real links keyed by IDVinculo rather
		' than the generic single entry.
		Return Tuple.Create(False, dsVinculos.Tables(0).ToDictionary("IDVinculo", "Vinculo"))

	End Function

	''' <summary>
	''' Expects LVinculos in the shape returned by GetVinculosParaNovaFolhaManual. Every entry
	''' becomes one description of a single new sheet for the month and FF, and all are saved in one
	''' GravaFolhaVencimentos call.
	''' </summary>
	Public Sub CreateFolhasVencimentosManuais(IDEscola As Integer, Ano As Integer, Mes As Integer, FF As Integer, FolhaUnica As Boolean, LVinculos As Dictionary(Of Integer, String), UtilizadorLOG As String)

		Dim _Util As New TalroZo.Pessoal.UtilVencimentosFolhas
		Dim Ldescricao As New List(Of DTOFolhaVencimentosDescricao)

		' The last number is asked for by school and year only, so the new descriptions continue
		' that year's sequence.
		Dim UltimoNumero As Integer = _Util.GetUltimoNumeroFolha(IDEscola, Ano)

		For Each keyVinculo As Integer In LVinculos.Keys
			' Numbers are consecutive in dictionary order: if the last number is 12 and two links
			' are passed, their descriptions get 13 and 14.
			UltimoNumero += 1
			' Id 0 and an empty rubric list make a new description with no values yet; the link
			' key and name come straight from the dictionary.
			Ldescricao.Add(New DTOFolhaVencimentosDescricao(0, keyVinculo, LVinculos.Item(keyVinculo), False, False, False, UltimoNumero, 0, "", New List(Of DTOFolhaVencDescrRubricas), True))
		Next

		' Id 0 marks the sheet itself as new; it carries all descriptions built above.
		Dim dtoFV As New DTOFolhaVencimentos(0, Ano, Mes, FF, FolhaUnica, Ldescricao)

		_Util.GravaFolhaVencimentos(IDEscola, Ano, Mes, FF, dtoFV, UtilizadorLOG)

	End Sub

#End Region

#Region "B - Mudar Vencimentos de FF"

	''' <summary>
	''' Obtem um conjunto de itens de VencimentosBase para um mês e ano em concreto
	''' <br>e que NÃO tenham de ser alteradas as suas Fontes de Financiamento inicial</br>
	''' </summary>
	''' <param name="Ano"></param>
	''' <param name="Mes"></param>
	''' <param name="FFaIgnorar"></param>
	''' <returns>Devolve um conjunto de itens DTOVencimentosMudaFF</returns>
	Public Function GetVencimentosParaMudarFF(Ano As Integer, Mes As Integer, FFaIgnorar As Integer) As List(Of DTOVencimentosMudaFF)
		' CGA entries are added first and SS entries after them, so a salary with both kinds of
		' discount lines appears twice, once tagged per regime.
		Dim Lresult As New List(Of DTOVencimentosMudaFF)

		Dim LSQL As String

		' One row per salary, joined to its CGA discount lines and its employee, with the employer
		' share of those lines summed as EntPatronal; the inner join drops salaries without CGA
		' lines.
		LSQL = "SELECT " & DAO.Vencimento.Pk_VencimentoColumn.QualifiedName & ", " & DAO.Vencimento.Fk_PessoalColumn.QualifiedName & ", " & DAO.Vencimento.NomeColumn.QualifiedName & ", " & DAO.Vencimento.ActividadeColumn.QualifiedName & ", "
		LSQL &= DAO.Vencimento.TotalAbonosColumn.QualifiedName & ", " & DAO.Vencimento.FonteFinanciamentoColumn.QualifiedName & ", " & DAO.Pessoal.NumprocColumn.QualifiedName & ", SUM(" & DAO.VencimentosDescontosCGA.EntidadePatronalColumn.QualifiedName & ") AS EntPatronal "
		LSQL &= "FROM " & DAO.Tables.Vencimento & " INNER JOIN "
		LSQL &= DAO.Tables.VencimentosDescontosCGA & " ON " & DAO.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DAO.VencimentosDescontosCGA.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
		LSQL &= DAO.Tables.Pessoal & " ON " & DAO.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DAO.Pessoal.Pk_PessoalColumn.QualifiedName & " "
		LSQL &= "WHERE (" & DAO.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DAO.Vencimento.MesColumn.QualifiedName & " = @Mes) "
		LSQL &= "GROUP BY " & DAO.Vencimento.Pk_VencimentoColumn.QualifiedName & ", " & DAO.Vencimento.Fk_PessoalColumn.QualifiedName & ", " & DAO.Vencimento.NomeColumn.QualifiedName & ", " & DAO.Vencimento.ActividadeColumn.QualifiedName & ", "
		LSQL &= DAO.Vencimento.TotalAbonosColumn.QualifiedName & ", " & DAO.Vencimento.FonteFinanciamentoColumn.QualifiedName & ", " & DAO.Pessoal.NumprocColumn.QualifiedName & " "
		' FonteFinanciamento is a grouping column, so this HAVING removes salaries already on
		' FFaIgnorar just as a WHERE would.
		LSQL &= "HAVING (" & DAO.Vencimento.FonteFinanciamentoColumn.QualifiedName & " <> @FFaIgnorar)"

		Dim RVenc As DataTable
		RVenc = SQL.Q([Shared].BdItem.GALMELIO_PESSOAL, LSQL, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes),
					  SQL.Parameter("FFaIgnorar", FFaIgnorar))

		For Each LVenc As DataRow In RVenc.Rows
			' The summed CGA employer share is rounded to 2 decimals and the entry is tagged
			' "CGA".
			Lresult.Add(New DTOVencimentosMudaFF(LVenc.Try("Pk_Vencimento", 0), LVenc.Try("FK_Pessoal", 0), LVenc.Try("NumProc", 0), LVenc.Try("Nome", ""),
												 LVenc.Try("FonteFinanciamento", 0), LVenc.Try("Actividade", 0), LVenc.Try("TotalAbonos", 0.0),
												 Arredonda(LVenc.Try("EntPatronal", 0.0), 2), "CGA"))
		Next

		Dim RDiasR As DataTable
		' Grouping also on SinalDias and SinalRemun gives each salary one row per sign
		' combination, each with its summed ValorAbono as Remuneracao and the employee's SS
		' employer percentage.
		LSQL = "SELECT " & DAO.Vencimento.Pk_VencimentoColumn.QualifiedName & ", " & DAO.Vencimento.Fk_PessoalColumn.QualifiedName & ", " & DAO.Vencimento.NomeColumn.QualifiedName & ", " & DAO.Vencimento.ActividadeColumn.QualifiedName & ", "
		LSQL &= DAO.Vencimento.TotalAbonosColumn.QualifiedName & ", " & DAO.Vencimento.FonteFinanciamentoColumn.QualifiedName & ", " & DAO.Pessoal.NumprocColumn.QualifiedName & ", SUM(" & DAO.VencimentosDescontosSegSocial.ValorAbonoColumn.QualifiedName & ") AS Remuneracao, "
		LSQL &= DAO.VencimentosDescontosSegSocial.SinalDiasColumn.QualifiedName & ", " & DAO.VencimentosDescontosSegSocial.SinalRemunColumn.QualifiedName & ", " & DAO.Pessoal.EntidadePatronalSSColumn.QualifiedName & " "
		LSQL &= "FROM " & DAO.Tables.Vencimento & " INNER JOIN "
		LSQL &= DAO.Tables.VencimentosDescontosSegSocial & " ON " & DAO.Vencimento.Pk_VencimentoColumn.QualifiedName & " = " & DAO.VencimentosDescontosSegSocial.Fk_VencimentoColumn.QualifiedName & " INNER JOIN "
		LSQL &= DAO.Tables.Pessoal & " ON " & DAO.Vencimento.Fk_PessoalColumn.QualifiedName & " = " & DAO.Pessoal.Pk_PessoalColumn.QualifiedName & " "
		LSQL &= "WHERE (" & DAO.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DAO.Vencimento.MesColumn.QualifiedName & " = @Mes) "
		LSQL &= "GROUP BY " & DAO.Vencimento.Pk_VencimentoColumn.QualifiedName & ", " & DAO.Vencimento.Fk_PessoalColumn.QualifiedName & ", " & DAO.Vencimento.NomeColumn.QualifiedName & ", " & DAO.Vencimento.ActividadeColumn.QualifiedName & ", "
		LSQL &= DAO.Vencimento.TotalAbonosColumn.QualifiedName & ", " & DAO.Vencimento.FonteFinanciamentoColumn.QualifiedName & ", " & DAO.Pessoal.NumprocColumn.QualifiedName & ", " & DAO.VencimentosDescontosSegSocial.SinalDiasColumn.QualifiedName & ", "
		LSQL &= DAO.VencimentosDescontosSegSocial.SinalRemunColumn.QualifiedName & ", " & DAO.Pessoal.EntidadePatronalSSColumn.QualifiedName & " "
		LSQL &= "HAVING (" & DAO.Vencimento.FonteFinanciamentoColumn.QualifiedName & " <> @FFaIgnorar)"

		RDiasR = SQL.Q([Shared].BdItem.GALMELIO_PESSOAL, LSQL, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes),
					  SQL.Parameter("FFaIgnorar", FFaIgnorar))

		If RDiasR.Rows.Count > 0 Then
			' The distinct salary keys let the several sign rows of one salary be merged into a
			' single result entry.
			Dim lPKs As List(Of Integer) = CType(RDiasR.Distinct("Pk_Vencimento"), IEnumerable(Of Integer)).ToList()
			Dim totalRemuneracao As Double = 0
			Dim totalSS As Double = 0
			Dim auxRem As Double = 0
			Dim txSS As Double = 0
			For Each pk As Integer In lPKs
				Dim FKPessoal As Integer = 0
				Dim Numproc As Integer = 0
				Dim Nome As String = ""
				Dim FF As Integer = 0
				Dim Actividade As Integer = 0
				Dim TotalAbonos As Double = 0
				Dim TotalDescontos As Double = 0
				' Reset per salary so totals from the previous key do not leak into this one.
				txSS = 0
				auxRem = 0

				' pk is an Integer, so the filter expression compares numbers and picks every sign
				' row of this salary.
				Dim lRecs As DataRow() = RDiasR.Select("Pk_Vencimento = " & pk & "")

				For Each row In lRecs
					FKPessoal = row.Try("FK_Pessoal", 0)
					Numproc = row.Try("NumProc", 0)
					Nome = row.Try("Nome", "")
					FF = row.Try("FonteFinanciamento", 0)
					Actividade = row.Try("Actividade", 0)
					TotalAbonos = row.Try("TotalAbonos", 0.0)
					' The stored value is a percentage and becomes a fraction, e.g. 23.75 gives
					' 0.2375; every row of one salary carries the same employee value.
					txSS = row.Try("EntidadePatronalSS", 0.0) / 100
					' A row counts as a reduction if either sign is "-". Example: rows of 1000
					' with no sign and 200 with SinalDias "-" leave auxRem at 800.
					If row.Try("SinalDias", "") = "-" OrElse row.Try("SinalRemun", "") = "-" Then '=> Redução
						auxRem -= row.Try("Remuneracao", 0.0)
					Else
						auxRem += row.Try("Remuneracao", 0.0)
					End If
				Next

				' The rate applies to the net remuneration once all rows are summed; 800 at 0.2375
				' gives 190.00.
				totalSS = auxRem * txSS

				' Descriptive fields come from the last row read, which are the same for every row
				' of the salary since they are grouping columns.
				Lresult.Add(New DTOVencimentosMudaFF(pk, FKPessoal, Numproc, Nome,
													 FF, Actividade, TotalAbonos,
													 Arredonda(totalSS, 2), "SS"))
			Next
		End If

		Return Lresult
	End Function

	''' <summary>
	''' Atualiza uma coleção de Vencimentos de um mesmo Ano e Mês para uma nova FF
	''' e correspondentes Folhas de Vencimentos
	''' </summary>
	''' <param name="Ano"></param>
	''' <param name="Mes"></param>
	''' <param name="LPKSVencimentosAMudar">Contém as PKs para todos os Vencimentosbase a alterar FF</param>
	''' <param name="FFNova"> para onde passa a ser a FF de todos os vencimentos</param>
	Public Sub SaveVencimentos_MudarFF(Ano As Integer, Mes As Integer, LPKSVencimentosAMudar As List(Of Integer), FFNova As Integer,
									   EscolaContinente As Boolean, TratarDiasHorarioIncompleto As Boolean,
									   UtilizadorLOG As String, PBar As [Shared].ProgressReporter, NIFEscola As String)

		' Left keeps the tag within 50 characters, and the same tag marks every save done by this
		' method and the recalculation.
		Dim strLogFFVenc As String = Left("M.FF - " & UtilizadorLOG, 50)

		If PBar IsNot Nothing Then
			' Only two steps are reported, at positions 1 and 2, before the recalculation runs.
			PBar.SetMinMax(1, 3)
		End If

		Dim [iN] As Integer = 1

		Const CAPTION_REC_FOLHAS As String = "A recalcular folhas de vencimentos (2 de 2)"

		If PBar IsNot Nothing Then
			PBar.ReportProgress([iN], "A atualizar vencimentos (1 de 2)")
		End If
		[iN] += 1

		' Keys that no longer load (IsNew) are skipped without error, so the list may hold stale
		' keys.
		For Each PkVenc As Integer In LPKSVencimentosAMudar

			Dim DalVenc As New DAO.Vencimento(PkVenc)

			If DalVenc.IsNew Then
				Continue For
			End If

			'Grava a alteração no histórico
			Dim DalAlt As New DAO.VencimentosAlteraco(0)

			' The history row copies the same values into the previous and current fields, since
			' the only change, the FF, is not among the recorded fields.
			DalAlt.Fk_Vencimento = PkVenc
			DalAlt.Fk_Pessoal = DalVenc.Fk_Pessoal
			DalAlt.Ano = DalVenc.Ano
			DalAlt.Mes = DalVenc.Mes
			DalAlt.VencimentoBaseAnterior = DalVenc.VencimentoBase
			DalAlt.VencimentoHorarioAnterior = DalVenc.VencimentoHorario
			DalAlt.TotalAbonosAnterior = DalVenc.TotalAbonos
			DalAlt.TotalDescontosAnterior = DalVenc.TotalDescontos
			DalAlt.TotalReceberAnterior = DalVenc.TotalReceber
			DalAlt.ObservacoesAnterior = DalVenc.Observacoes

			DalAlt.VencimentoBaseActual = DalVenc.VencimentoBase
			DalAlt.VencimentoHorarioActual = DalVenc.VencimentoHorario
			DalAlt.TotalAbonosActual = DalVenc.TotalAbonos
			DalAlt.TotalDescontosActual = DalVenc.TotalDescontos
			DalAlt.TotalReceberActual = DalVenc.TotalReceber
			DalAlt.ObservacoesActual = DalVenc.Observacoes

			' The history entry is saved before the salary itself, so it exists even if the salary
			' save fails.
			DalAlt.Save(strLogFFVenc)

			'Atualiza o vencimento
			DalVenc.FonteFinanciamento = FFNova

			DalVenc.Save(strLogFFVenc)

		Next

		'Atualiza as folhas de vencimentos
		If PBar IsNot Nothing Then
			PBar.ReportProgress([iN], "", CAPTION_REC_FOLHAS)
		End If
		[iN] += 1

		'Obtem todas as FFs do mes e ano
		Dim LFFsSQL As String = "SELECT " & DAO.FolhasVencimento.FonteFinanciamentoColumn.QualifiedName & " "
		LFFsSQL &= "FROM " & DAO.Tables.FolhasVencimento & " "
		' Only sheets whose school key is 1 are read, matching the school id 1 passed to
		' RecalculaFolhasVencimentos below.
		LFFsSQL &= "WHERE (" & DAO.FolhasVencimento.AnoColumn.QualifiedName & " = @Ano) AND " &
					"(" & DAO.FolhasVencimento.MesColumn.QualifiedName & " = @Mes) AND " &
					"(" & DAO.FolhasVencimento.Fk_EscolaColumn.QualifiedName & " = 1)"

		Dim RFFs As DataTable
		RFFs = SQL.Q([Shared].BdItem.GALMELIO_PESSOAL, LFFsSQL, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))

		Dim LFF As New List(Of Integer)

		If RFFs.Rows.Count > 0 Then
			' Distinct keeps each FF once even when several sheets share it.
			LFF = CType(RFFs.Distinct("FonteFinanciamento"), IEnumerable(Of Integer)).ToList() '= as FFs diferentes
		End If

		' Adding the new FF makes sure its sheet is recalculated even when no sheet for it exists
		' yet this month.
		If Not LFF.Contains(FFNova) Then
			LFF.Add(FFNova)
		End If

		'Vou buscar o vencimento base da FF

		Dim UtilV = New UtilVencimentosFolhas

		Dim FFVb As Integer = TalroZo.GLOBAL_.FFService.GetFF_111(Ano, "")

		' Recalculates the month's sheets of school 1 over every FF in LFF, both the old ones that
		' lost salaries and the new one that gained them.
		UtilV.RecalculaFolhasVencimentos(1, Ano, Mes, FFVb, True, EscolaContinente, TratarDiasHorarioIncompleto, strLogFFVenc, LFF, NIFEscola)

	End Sub

	''' <summary>
	''' Ajusta valores nas Folhas de Vencimentos, resultantes da alteração da FF de um conjunto de vencimentos
	''' </summary>
	''' <param name="FolhaRemover"></param>
	''' <param name="FolhaAjustar"></param>
	Public Sub AjustaTotaisFolhaVenc_MudaFF(FolhaRemover As List(Of DTOFolhaVencDescrRubricas), FolhaAjustar As List(Of DTOFolhaVencDescrRubricas),
											  UtilizadorLOG As String)

		' Left keeps the tag within 50 characters for the save calls.
		Dim strLogMFF As String = Left("A.T.F.V. - " & UtilizadorLOG, 50)

		'Trata da subtração dos imputs a subtrair e do que está na FV
		Dim LFVDescrIDs As New List(Of Integer)
		' First pass: each DTO's six activity values are subtracted from the stored rubric row and
		' rounded to 2 decimals, e.g. 150.00 minus 49.50 becomes 100.50; rows no longer in the
		' database are skipped.
		For Each regFV As DTOFolhaVencDescrRubricas In FolhaRemover

			Dim DAOFVR As New DAO.FolhasVencimentosDescricaoRubrica(regFV.PK_FolhaVencDescrRubricas)

			If DAOFVR.IsNew Then
				Continue For
			End If

			'Atualiza os valores a subtrair
			DAOFVR.Activ190Valor = Arredonda(DAOFVR.Activ190Valor - regFV.Activ190_Valor, 2)
			DAOFVR.Activ191Valor = Arredonda(DAOFVR.Activ191Valor - regFV.Activ191_Valor, 2)
			DAOFVR.Activ192Valor = Arredonda(DAOFVR.Activ192Valor - regFV.Activ192_Valor, 2)
			DAOFVR.Activ197Valor = Arredonda(DAOFVR.Activ197Valor - regFV.Activ197_Valor, 2)
			DAOFVR.Activ198Valor = Arredonda(DAOFVR.Activ198Valor - regFV.Activ198_Valor, 2)
			DAOFVR.Activ199Valor = Arredonda(DAOFVR.Activ199Valor - regFV.Activ199_Valor, 2)
			DAOFVR.Save(strLogMFF)

			'Agrupa por Pks
			If Not LFVDescrIDs.Contains(DAOFVR.Fk_FolhaVencimentosDescricao) Then
				LFVDescrIDs.Add(DAOFVR.Fk_FolhaVencimentosDescricao)
			End If
		Next

		'Atualiza o valor das folhas de vencimentos
		For Each DescrID As Integer In LFVDescrIDs

			Dim DalDescrFV As New DAO.FolhasVencimentosDescricao(DescrID)
			If DalDescrFV.IsNew Then
				Continue For
			End If

			' The total sums eight activity columns over all rubric rows of the description,
			' including Activ957Valor and Activ519Valor, which this method never changes.
			Dim sqlTotal As String = "SELECT SUM(Activ190Valor + Activ191Valor + Activ192Valor + Activ197Valor + Activ198Valor + Activ199Valor + Activ957Valor + Activ519Valor) AS Total "
			sqlTotal &= "FROM " & DAO.Tables.FolhasVencimentosDescricaoRubrica & " "
			sqlTotal &= "WHERE (" & DAO.FolhasVencimentosDescricaoRubrica.Fk_FolhaVencimentosDescricaoColumn.QualifiedName & " = @FK)"

			'Calcula o novo total
			Dim RDescrFVRub As DataTable = SQL.Q([Shared].BdItem.GALMELIO_PESSOAL, sqlTotal, SQL.Parameter("FK", DescrID))

			Dim TotalFV As Double = 0
			' With no rows the sheet value stays 0.
			If RDescrFVRub.Rows.Count <> 0 Then
				TotalFV = RDescrFVRub.Rows(0).Try("Total", 0.0)
			End If
			DalDescrFV.ValorFolha = Arredonda(TotalFV, 2)
			DalDescrFV.Save(strLogMFF)

		Next

		'Trata da adição dos imputs a somar e do que está na FV
		LFVDescrIDs.Clear()
		' Second pass mirrors the first but adds the DTO values instead of subtracting them.
		For Each regFV As DTOFolhaVencDescrRubricas In FolhaAjustar

			Dim DAOFVR As New DAO.FolhasVencimentosDescricaoRubrica(regFV.PK_FolhaVencDescrRubricas)

			If DAOFVR.IsNew Then
				Continue For
			End If

			'Atualiza os valores a somar
			DAOFVR.Activ190Valor = Arredonda(DAOFVR.Activ190Valor + regFV.Activ190_Valor, 2)
			DAOFVR.Activ191Valor = Arredonda(DAOFVR.Activ191Valor + regFV.Activ191_Valor, 2)
			DAOFVR.Activ192Valor = Arredonda(DAOFVR.Activ192Valor + regFV.Activ192_Valor, 2)
			DAOFVR.Activ197Valor = Arredonda(DAOFVR.Activ197Valor + regFV.Activ197_Valor, 2)
			DAOFVR.Activ198Valor = Arredonda(DAOFVR.Activ198Valor + regFV.Activ198_Valor, 2)
			DAOFVR.Activ199Valor = Arredonda(DAOFVR.Activ199Valor + regFV.Activ199_Valor, 2)
			DAOFVR.Save(strLogMFF)

			'Agrupa por Pks
			If Not LFVDescrIDs.Contains(DAOFVR.Fk_FolhaVencimentosDescricao) Then
				LFVDescrIDs.Add(DAOFVR.Fk_FolhaVencimentosDescricao)
			End If
		Next

		'Atualiza o valor das folhas de vencimentos
		For Each DescrID As Integer In LFVDescrIDs

			Dim DalDescrFV As New DAO.FolhasVencimentosDescricao(DescrID)
			If DalDescrFV.IsNew Then
				Continue For
			End If

			Dim sqlTotal As String = "SELECT SUM(Activ190Valor + Activ191Valor + Activ192Valor + Activ197Valor + Activ198Valor + Activ199Valor + Activ957Valor + Activ519Valor) AS Total "
			sqlTotal &= "FROM " & DAO.Tables.FolhasVencimentosDescricaoRubrica & " "
			sqlTotal &= "WHERE (" & DAO.FolhasVencimentosDescricaoRubrica.Fk_FolhaVencimentosDescricaoColumn.QualifiedName & " = @FK)"

			'Calcula o novo total
			Dim RDescrFVRub As DataTable = SQL.Q([Shared].BdItem.GALMELIO_PESSOAL, sqlTotal, SQL.Parameter("FK", DescrID))

			Dim TotalFV As Double = 0
			If RDescrFVRub.Rows.Count <> 0 Then
				TotalFV = RDescrFVRub.Rows(0).Try("Total", 0.0)
			End If
			DalDescrFV.ValorFolha = Arredonda(TotalFV, 2)
			DalDescrFV.Save(strLogMFF)

		Next

	End Sub

#End Region

End Class

End Namespace
