' Builds a monthly salary map for one school, year and month, optionally narrowed to one staff
' member (PKPessoal) and one funding source (FF), and returns it as a DataTable. Allowance,
' deduction, retroactive IRS and per-tax-number IRS rate queries are run first. Each salary record
' is then turned into a block of at least four rows, placing allowance and deduction rows side by
' side, and the blocks are merged into one table with month text, funding source and INSS number
' columns added. Records with no non-zero allowance come from a last query as header-only blocks,
' and a final pass relabels service-provider rows. Two local lambdas write to shared variables
' (TaxaFuncionario, NISS, QuantidadeHoras, TextoSql), so their values belong to whichever staff
' member they were last called for.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.UtilService

Namespace Pessoal
''' <summary>
''' Holds no fields, so each call to the map method builds its own tables and nothing carries over
''' between calls.
''' </summary>
Public Class ImpressoesAngolaService


   Public Sub New()


   End Sub
	
   ''' <summary>
   ''' PKPessoal = 0 means all staff and FF = 0 means all funding sources, because the matching
   ''' WHERE conditions are only appended when the value is non-zero. NomeMes is copied as-is into
   ''' the MesTexto column of every returned row. The result has the dataT columns plus MesTexto, FF
   ''' and NISS.
   ''' </summary>
   Public Function ImprimirMapa030_Angola(IDEscola As Integer, Ano As Integer, Mes As Integer, PKPessoal As Integer, FF As Integer, NomeMes As String) As DataTable
			Dim dataT As New DataTable
			Dim DataTableComplementar As New DataTable
			Dim s As String
			Dim objUtilService As New TalroZo.GLOBAL_.UtilService
			Dim objIrtService As New IRTService
			Dim ListaVencimentos As New List(Of Integer)
			Dim TextoSql As String = ""

			' dataT is a scratch table that is refilled for each salary record. Every Rows.Add
			' below passes 19 values by position, so the column order here must match them.
			' Processo receives NumProc, Horario receives HorarioSemanal, Vencimento receives
			' VencimentoHorario and NIB receives the chosen IBAN.
			dataT.Columns.Add("Nome", GetType(String))
			dataT.Columns.Add("NIF", GetType(String))
			dataT.Columns.Add("Indice", GetType(String))
			dataT.Columns.Add("VencimentoBase", GetType(Double))
			dataT.Columns.Add("TipoAbono", GetType(String))
			dataT.Columns.Add("ValorAbono", GetType(Double))
			dataT.Columns.Add("TipoDesconto", GetType(String))
			dataT.Columns.Add("ValorDesconto", GetType(Double))
			dataT.Columns.Add("TotalReceber", GetType(Double))
			dataT.Columns.Add("Observacoes", GetType(String))
			dataT.Columns.Add("Processo", GetType(String))
			dataT.Columns.Add("Horario", GetType(String))
			dataT.Columns.Add("Vencimento", GetType(String))
			dataT.Columns.Add("Categoria", GetType(String))
			dataT.Columns.Add("NIB", GetType(String))
			dataT.Columns.Add("SituacaoFiscal", GetType(String))
			dataT.Columns.Add("TxIRS", GetType(String))
			dataT.Columns.Add("PKPessoal", GetType(Integer))
			dataT.Columns.Add("PKVencimento", GetType(Integer))
			dataT.AcceptChanges()

			' Filled by LerINSS. TaxaFuncionario is appended to INSS (type 80) deduction labels,
			' and NISS fills the NISS column of each block.
			Dim TaxaFuncionario As Double = 0
			Dim NISS As String = ""

			' Both values are reset first, so a staff member with no data gets 0 and "" rather
			' than the previous member's values. The rate fallback also applies when the monthly
			' file has a row whose rate is 0. In that case the file's number is kept and
			' NumBeneficiario is used only when that number is blank.
			Dim LerINSS As Action(Of Integer) = Sub(FKPessoalINSS As Integer)
			TaxaFuncionario = 0
			NISS = ""
			TextoSql = "SELECT FicheiroINSSValores.TaxaFuncionario, FicheiroINSSValores.NumeroINSS "
			TextoSql &= "From FicheiroINSSValores INNER JOIN "
			TextoSql &= "FicheiroINSS ON FicheiroINSSValores.FK_FicheiroINSS = FicheiroINSS.PK_FicheiroINSS "
			TextoSql &= "WHERE  (FicheiroINSS.Ano = @Ano) AND (FicheiroINSS.Mes = @Mes) AND (FicheiroINSSValores.FK_Pessoal = @FKPessoal)"

			' The INSS rate and number come from the monthly INSS file for the given staff member.
			' They are read again for each record's staff member.
			Dim dtINSS = SQL.Q(BdItem.Pessoal, TextoSql, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FKPessoal", FKPessoalINSS))
			' Only the first matching row is read. Any further rows for the same month and staff
			' member are ignored.
			If dtINSS.Rows.Count > 0 Then
				TaxaFuncionario = dtINSS.Rows(0).[Try]("TaxaFuncionario", 0.0)
				NISS = dtINSS.Rows(0).[Try]("NumeroINSS", "")
			End If

			If TaxaFuncionario = 0 Then
				TextoSql = "SELECT PessoalDescontos.ValorPercentagem, PessoalDescontos.NumBeneficiario "
				TextoSql &= "From PessoalDescontos INNER JOIN "
				TextoSql &= "Descontos ON PessoalDescontos.FK_Desconto = Descontos.PK_Desconto "
				TextoSql &= "WHERE (Descontos.TipoDesconto = 80) AND (PessoalDescontos.FK_Pessoal = @FKPessoal) "

				Dim dtDescontoINSS = SQL.Q(BdItem.Pessoal, TextoSql, SQL.Parameter("FKPessoal", FKPessoalINSS))
				If dtDescontoINSS.Rows.Count > 0 Then
					TaxaFuncionario = dtDescontoINSS.Rows(0).[Try]("ValorPercentagem", 0.0)
					If Trim(NISS) = "" Then
						NISS = dtDescontoINSS.Rows(0).[Try]("NumBeneficiario", "")
					End If
				End If

			End If
			End Sub
			' Initial read for the caller's filter. In the main loop it is read again from each
			' record's first allowance row, and in the last branch from each remaining record.
			LerINSS(PKPessoal)

			Dim QuantidadeHoras As Double = 0
			' Adds Horas1D, Horas2D, Valor2D, Horas1N and Horas2N for the staff member's salary
			' records of the month. Only the first row's total is kept, rounded to 2 decimals;
			' with no rows QuantidadeHoras stays 0. The result is only used to label allowances
			' with codes ND280 and D210.
			Dim LerHorasExtras As Action(Of Integer) = Sub(FKPessoalHoras As Integer)
			QuantidadeHoras = 0
			TextoSql = "SELECT VencimentosHorasExtraordinarias.Horas1D + VencimentosHorasExtraordinarias.Horas2D + VencimentosHorasExtraordinarias.Valor2D + VencimentosHorasExtraordinarias.Horas1N + VencimentosHorasExtraordinarias.Horas2N AS Total "
			TextoSql &= "From VencimentosHorasExtraordinarias INNER JOIN "
			TextoSql &= "Vencimentos ON VencimentosHorasExtraordinarias.FK_Vencimento = Vencimentos.PK_Vencimento "
			TextoSql &= "WHERE (Vencimentos.FK_Pessoal = @FKPessoal) AND (Vencimentos.Ano = @Ano) AND (Vencimentos.Mes = @Mes)"

			Dim dtHorasExtras = SQL.Q(BdItem.Pessoal, TextoSql, SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FKPessoal", FKPessoalHoras))
			If dtHorasExtras.Rows.Count > 0 Then
				QuantidadeHoras = TalroZo.GLOBAL_.UtilService.Arredonda(dtHorasExtras.Rows(0).[Try]("Total", 0.0), 2)
			End If
			End Sub
			LerHorasExtras(PKPessoal)

			' Allowance query: one row per allowance of each salary record, with the rubric's
			' designation, type, retroactive flag and internal code. Categoria takes the salary
			' record's own category when it is non-empty, otherwise the staff category. Both
			' branches are given the same accent-insensitive collation.
			s = DALPESSOAL.DB.Select(DALPESSOAL.Vencimento.Columns.Pk_Vencimento, DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome, DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Indice, DALPESSOAL.Vencimento.Columns.VencimentoBase, DALPESSOAL.Vencimento.Columns.TotalReceber, DALPESSOAL.Vencimento.Columns.Observacoes, DALPESSOAL.Pessoal.Columns.Nif_MultiMoeda & " AS CF ", DALPESSOAL.TabelaRubrica.Columns.Designacao, DALPESSOAL.VencimentosAbono.Columns.Valor, DALPESSOAL.Vencimento.Columns.HorarioSemanal, DALPESSOAL.Vencimento.Columns.VencimentoHorario, DALPESSOAL.Pessoal.Columns.Numproc, DALPESSOAL.Pessoal.Columns.Nib, " CASE WHEN (ISNULL(" & DALPESSOAL.Vencimento.CategoriaProfissionalVencColumn.QualifiedName & ",'') = '') THEN " & DALPESSOAL.CategoriaProfissional.CategoriaColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI ELSE " & DALPESSOAL.Vencimento.CategoriaProfissionalVencColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI END AS Categoria", DALPESSOAL.EstadosCivi.Columns.Pk_EstadoCivil, DALPESSOAL.Pessoal.Columns.Numfil, DALPESSOAL.Pessoal.Columns.Numtit, DALPESSOAL.Vencimento.Columns.TaxaIRSVencimento, DALPESSOAL.TabelaRubrica.CodigoInternoColumn.QualifiedName, DALPESSOAL.Pessoal.NfildefColumn.QualifiedName, DALPESSOAL.Vencimento.Columns.SitFiscal_EstadoCivil, DALPESSOAL.Vencimento.Columns.SitFiscal_Titulares, DALPESSOAL.Vencimento.Columns.SitFiscal_Dependentes, DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName, DALPESSOAL.Pessoal.IbanColumn.QualifiedName, DALPESSOAL.Pessoal.Swift_BicColumn.QualifiedName, DALPESSOAL.Pessoal.Iban_MultiMoedaColumn.QualifiedName, DALPESSOAL.Pessoal.Swift_Bic_MultiMoedaColumn.QualifiedName, DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName, DALPESSOAL.TabelaRubrica.TipoAbonoColumn.QualifiedName, DALPESSOAL.TabelaRubrica.RetroactivoColumn.QualifiedName).From(DALPESSOAL.Vencimento.Schema).InnerJoin(DALPESSOAL.VencimentosAbono.Fk_VencimentoColumn, DALPESSOAL.Vencimento.Pk_VencimentoColumn).InnerJoin(DALPESSOAL.TabelaRubrica.Pk_TabelaRubricaColumn, DALPESSOAL.VencimentosAbono.Fk_AbonoColumn).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).LeftOuterJoin(DALPESSOAL.CategoriaProfissional.Pk_CategoriaProfissionalColumn, DALPESSOAL.Pessoal.Id_CategoriaColumn).LeftOuterJoin(DALPESSOAL.EstadosCivi.Pk_EstadoCivilColumn, DALPESSOAL.Pessoal.Id_EstadoCivilColumn).BuildSqlStatement()
			' Allowances with value 0 are left out, so a record whose allowances are all zero is
			' missing from this table and is handled by the last query instead. FF and PKPessoal
			' are always passed as parameters, even when their conditions are not appended.
			s &= " WHERE (" & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND (" & DALPESSOAL.VencimentosAbono.Columns.Valor & " <> 0) "
			If PKPessoal <> 0 Then
				s &= "AND (" & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) "
			End If
			If FF <> 0 Then
				s &= "AND (" & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = @FF) "
			End If
			' Sorting by name and then allowance type sets the order in which allowances appear
			' within each record's block.
			s &= "ORDER BY " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome & ", " & DALPESSOAL.TabelaRubrica.Columns.TipoAbono & " "

			Dim Tabela = New DataSet()
			Tabela.Tables.Add(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, s, SQL.Parameter("IDEscola", IDEscola),
														SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", FF), SQL.Parameter("PKPessoal", PKPessoal)))


			' Deduction query with the same filters. It adds the deduction's Ordem, used later to
			' sort each record's deductions, and TipoDesconto, used to choose the rate suffix.
			' Zero-valued deductions are left out.
			s = DALPESSOAL.DB.Select(DALPESSOAL.Vencimento.Columns.Pk_Vencimento, DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome, DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Indice, DALPESSOAL.Vencimento.Columns.VencimentoBase, DALPESSOAL.Vencimento.Columns.TotalReceber, DALPESSOAL.Vencimento.Columns.Observacoes, DALPESSOAL.Pessoal.Columns.Cf, DALPESSOAL.Desconto.Columns.DescontoX, DALPESSOAL.VencimentosDesconto.Columns.Valor, DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName, DALPESSOAL.VencimentosDesconto.Columns.ObsVencDesconto, DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName, DALPESSOAL.Desconto.OrdemColumn.QualifiedName, DALPESSOAL.Desconto.TipoDescontoColumn.QualifiedName).From(DALPESSOAL.Vencimento.Schema).InnerJoin(DALPESSOAL.VencimentosDesconto.Fk_VencimentoColumn, DALPESSOAL.Vencimento.Pk_VencimentoColumn).InnerJoin(DALPESSOAL.Desconto.Pk_DescontoColumn, DALPESSOAL.VencimentosDesconto.Fk_DescontoColumn).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).BuildSqlStatement()
			s &= " WHERE (" & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND (" & DALPESSOAL.VencimentosDesconto.Columns.Valor & " <> 0) "
			If PKPessoal <> 0 Then
				s &= "AND (" & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) "
			End If
			If FF <> 0 Then
				s &= "AND (" & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = @FF) "
			End If
			s &= "ORDER BY " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome & ", " & DALPESSOAL.Desconto.Columns.Ordem & " "

			Dim Descontos = New DataSet()
			Descontos.Tables.Add(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, s, SQL.Parameter("IDEscola", IDEscola),
																			SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", FF), SQL.Parameter("PKPessoal", PKPessoal)))

			Dim sqlIRSDESC As String = ""

			'IRS Retroativo
			sqlIRSDESC = "SELECT " & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & ", " & DALPESSOAL.Vencimento.NomeColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.IndiceColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.VencimentoBaseColumn.QualifiedName & ", "
			sqlIRSDESC &= DALPESSOAL.Vencimento.TotalReceberColumn.QualifiedName & ", " & DALPESSOAL.Vencimento.ObservacoesColumn.QualifiedName & ", 'IRS_Retro' AS Desconto, IRSDiferenca AS Valor, " & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & ", "
			sqlIRSDESC &= "'' AS ObsVencDesconto, " & DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName & ", VencimentosBaseRetroactivos.Mes, TaxaAplicadaIRSRetroativos "
			sqlIRSDESC &= "FROM VencimentosBaseRetroactivos inner join "
			sqlIRSDESC &= "VencimentosBase on PK_VencimentoBase = FK_VencimentoBase inner join "
			sqlIRSDESC &= "Vencimentos on pk_vencimento = fk_vencimento "
			sqlIRSDESC &= " WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) AND (IRSDiferenca <> 0) "
			If PKPessoal <> 0 Then
				sqlIRSDESC &= "AND (" & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) "
			End If
			If FF <> 0 Then
				sqlIRSDESC &= "AND (" & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = @FF) "
			End If

			Dim tabIRSDESC As DataTable

			tabIRSDESC = SQL.Q(BdItem.Pessoal, sqlIRSDESC, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", FF), SQL.Parameter("PKPessoal", PKPessoal))
			' Runs after the deduction table is loaded and before the loop reads it, so any change
			' this call makes to Descontos.Tables(0) shows up in the deduction rows paired below.
			Dim chamadaIRSRetro As New ImpressoesServiceNew2
			chamadaIRSRetro.CheckReciboVencimentoDescontosIRS(Ano, Descontos.Tables(0), tabIRSDESC, False, False)

			'Taxas IRS
			Dim sqlTaxas As String = ""

			' One row per tax number (Cf) with the highest salary IRS rate, the highest
			' current-year rate from IR deductions (left join, so null when there is none) and the
			' highest effective monthly rate. Only the last branch uses it, to fill TxIRS.
			sqlTaxas = DALPESSOAL.DB.Select(DALPESSOAL.Pessoal.Columns.Cf, "MAX(" & DALPESSOAL.Vencimento.Columns.TaxaIRSVencimento & ") AS Taxa, MAX(" & DALPESSOAL.VencimentosDescontosIR.TaxaAplicadaCorrenteAnoColumn.QualifiedName & ") AS TaxaIRSDescontos, MAX(" & DALPESSOAL.Vencimento.Columns.TaxaEfetivaMensalIRS & ") AS TaxaEfetivaMensal ").From(DALPESSOAL.Vencimento.Schema).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).LeftOuterJoin(DALPESSOAL.VencimentosDescontosIR.Fk_VencimentoColumn, DALPESSOAL.Vencimento.Pk_VencimentoColumn).BuildSqlStatement()
			sqlTaxas &= " WHERE (" & DALPESSOAL.Vencimento.Fk_EscolaColumn.QualifiedName & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.AnoColumn.QualifiedName & " = @Ano) AND (" & DALPESSOAL.Vencimento.MesColumn.QualifiedName & " = @Mes) "
			If PKPessoal <> 0 Then
				sqlTaxas &= "AND (" & DALPESSOAL.Vencimento.Fk_PessoalColumn.QualifiedName & " = @PKPessoal) "
			End If
			If FF <> 0 Then
				sqlTaxas &= "AND (" & DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName & " = @FF) "
			End If

			sqlTaxas &= "GROUP BY " & DALPESSOAL.Pessoal.Columns.Cf & " "

			Dim tabelaTaxas As New DataSet
			tabelaTaxas.Tables.Add(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlTaxas, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", FF), SQL.Parameter("PKPessoal", PKPessoal)))

			'Fim Taxas IRS

			Dim listaPks As New List(Of Integer)
			' Keeps the caller's filter, because PKPessoal is overwritten with each row's staff
			' key inside the loop. The last query decides from this copy whether to filter by
			' staff member.
			Dim PKPessoalFiltro As Integer = PKPessoal
			' Distinct keys of salary records that have at least one non-zero allowance. When
			' there are none, -1 is added. No allowance or deduction row matches -1, so dataT
			' stays empty and that pass ends at the Continue For.
			listaPks = Tabela.Tables(0).Distinct("Pk_Vencimento").ToList()

			If listaPks.Count = 0 Then
				listaPks.Add(-1)
			End If

			'MTS
			For i As Integer = 0 To listaPks.Count - 1

				Dim contadorTabDesc As Integer = 0
				Dim tableDesc As New List(Of DataRow)
				' Clearing per record is required because dataT is copied whole into the result at
				' the end of each pass.
				dataT.Rows.Clear()

				' Collects this record's deductions sorted by Ordem. After the loop, PKPessoal
				' holds the staff key of the last deduction.
				For Each rowAbono As DataRow In Descontos.Tables(0).Select("PK_Vencimento = " & listaPks(i), "Ordem ASC")
					tableDesc.Add(rowAbono)
					PKPessoal = rowAbono.[Try]("PK_Pessoal", 0)
				Next

				' INSS data and overtime hours are read for the staff member on the record's first
				' allowance row, before any rows are labelled.
				Dim linhaRegisto As DataRow = Tabela.Tables(0).Select("PK_Vencimento = " & listaPks(i)).FirstOrDefault
				If linhaRegisto IsNot Nothing Then
					LerINSS(linhaRegisto.[Try]("PK_Pessoal", 0))
					LerHorasExtras(linhaRegisto.[Try]("PK_Pessoal", 0))
				End If

				' Declared outside the allowance loop so that leftover deduction rows and padding
				' rows repeat the values of the last allowance row read.
				Dim Nome As String = ""
				Dim CF As String = ""
				Dim Indice As String = ""
				Dim VencimentoBaseX As Double = 0
				Dim TotalReceberX As Double = 0
				Dim Observacoes As String = ""
				Dim HorarioSemanal As Double = 0
				Dim NumProc As Integer = 0
				Dim VencimentoHorario As Double = 0
				Dim Iban As String = ""
				Dim Categoria As String = ""
				Dim SituacaoFiscal As String = ""
				' TxirsVenc is never assigned in this branch, so TxIRS stays empty for records
				' that have allowances.
				Dim TxirsVenc As String = ""
				Dim FF_Texto As String = ""

				' Each allowance row produces one output row, and the n-th allowance is paired
				' with the n-th deduction through contadorTabDesc. For example, 3 allowances and 5
				' deductions give 3 paired rows, then 2 deduction-only rows from the loop after
				' this one.
				For Each row As DataRow In Tabela.Tables(0).Select("PK_Vencimento = " & listaPks(i))

					Dim TipoAbono As String = ""
					Dim Valor As Double = 0
					Dim TipoDesconto As String = ""
					Dim ValorDesconto As Double = 0

					PKPessoal = row.[Try]("PK_Pessoal", 0)
					Nome = objUtilService.TryGetValue(row("Nome"), "")
					CF = objUtilService.TryGetValue(row("CF"), "")
					Indice = objUtilService.TryGetValue(row("Indice"), "")
					VencimentoBaseX = objUtilService.TryGetValue(row("VencimentoBase"), 0.0)

					TipoAbono = objUtilService.TryGetValue(row("Designacao"), "")
					' For a non-retroactive IRS-type allowance, the text returned for this salary
					' record, year and month is appended to the designation.
					If row.[Try]("TipoAbono", 0) = TiposAbono.IRS AndAlso Not row.[Try](Of Boolean)("Retroactivo", False) Then
						Dim chamadaCheck As New ImpressoesServiceNew2
						TipoAbono &= chamadaCheck.CheckReciboVencimentoRetroativosAltPosRemun(listaPks(i), Ano, Mes)
					End If

					Valor = objUtilService.TryGetValue(row("Valor"), 0.0)

					Observacoes = objUtilService.TryGetValue(row("Observacoes"), "")
					TotalReceberX = objUtilService.TryGetValue(row("TotalReceber"), 0.0)

					NumProc = objUtilService.TryGetValue(row("NumProc"), 0)
					HorarioSemanal = objUtilService.TryGetValue(row("HorarioSemanal"), 0.0)
					VencimentoHorario = objUtilService.TryGetValue(row("VencimentoHorario"), 0.0)

					' The multi-currency IBAN is preferred, and the plain IBAN is used only when
					' it is blank.
					Iban = objUtilService.TryGetValue(row("Iban_MultiMoeda"), "")
					If Trim(Iban) = "" Then
						Iban = objUtilService.TryGetValue(row("Iban"), "")
					End If

					Categoria = objUtilService.TryGetValue(row("Categoria"), "")

					Dim CodigoInterno As String = objUtilService.TryGetValue(row("CodigoInterno"), "")
					' Prefixes the funding source with "FF", so a value of 3 gives "FF3". The last
					' row read sets the FF column for the whole block.
					FF_Texto = "FF" & DataRows.[Try](Of String)(row, "FonteFinanciamento", "0")
					Dim SitFiscalEstadoCivil As String = DataRows.[Try](Of String)(row, "SitFiscal_EstadoCivil", "")
					Dim SitFiscalTitulares As Integer = DataRows.[Try](row, "SitFiscal_Titulares", 0)
					Dim SitFiscalDependentes As Integer = DataRows.[Try](row, "SitFiscal_Dependentes", 0)

					' Fiscal situation saved on the salary record takes precedence. For example,
					' "Casado(a)" with 2 holders and 0 dependents gives "Casado(a) / 2 Titular(es)
					' / Sem Dependentes".
					If Trim(SitFiscalEstadoCivil) <> "" Then
						SituacaoFiscal = SitFiscalEstadoCivil & " / " & SitFiscalTitulares & " Titular(es)"
						Select Case SitFiscalDependentes
							Case 0
								SituacaoFiscal &= " / Sem Dependentes"
							Case Else
								SituacaoFiscal &= " / " & SitFiscalDependentes & " Dependente(s)"
						End Select
					Else
						Dim EstadoCivil As String = ""
						' Otherwise it is derived from the staff record. Marital-status keys 1 and
						' 5 print "Casado(a)", and any other key, including a missing one read as
						' 0, prints "Não Casado(a)".
						Select Case objUtilService.TryGetValue(row("Pk_EstadoCivil"), 0)
							Case 1, 5
								EstadoCivil = "Casado(a)"
							Case Else
								EstadoCivil = "Não Casado(a)"
						End Select
						SituacaoFiscal = EstadoCivil & " / " & objUtilService.TryGetValue(row("Numtit"), 0) & " Titular(es)"
						' Dependents are NumFil plus Nfildef. For example, 2 + 1 gives " / 3
						' Dependente(s)".
						Dim QTDD As Integer = DataRows.[Try](row, "NumFil", 0) + DataRows.[Try](row, "Nfildef", 0)
						Select Case QTDD
							Case 0
								SituacaoFiscal &= " / Sem Dependentes"
							Case Else
								SituacaoFiscal &= " / " & QTDD & " Dependente(s)"
						End Select
					End If

					' Deduction columns stay "" and 0 once this record's deductions run out.
					If tableDesc.Count > contadorTabDesc Then

						If tableDesc(contadorTabDesc)("Desconto") Is DBNull.Value = False Then
							TipoDesconto = CStr(tableDesc(contadorTabDesc)("Desconto"))
							Dim infoExtra = DataRows.[Try](Of String)(tableDesc(contadorTabDesc), "ObsVencDesconto", "")
							' For type 100, the text before the first " » " in ObsVencDesconto is
							' passed as the bracket to GetTaxaIRT_PeloEscalao, and a non-zero rate
							' is appended, such as " (10 %)". For type 80, the INSS rate read for
							' this staff member is appended. Other types keep the plain
							' description.
							Select Case DataRows.[Try](tableDesc(contadorTabDesc), "TipoDesconto", 0)
								Case 100
									Dim parseInfo() As String = Split(infoExtra, " » ")
									If parseInfo.Length > 0 Then
										Dim ValorTaxaIRT As Double = objIrtService.GetTaxaIRT_PeloEscalao(Ano, parseInfo(0))
										If ValorTaxaIRT <> 0 Then
											TipoDesconto &= " (" & ValorTaxaIRT & " %)"
										End If
									End If
								Case 80 'INSS
									If TaxaFuncionario <> 0 Then
										TipoDesconto &= " (" & TaxaFuncionario & " %)"
									End If
							End Select
						End If

						If tableDesc(contadorTabDesc)("Valor") Is DBNull.Value = False Then
							ValorDesconto = CDbl(tableDesc(contadorTabDesc)("Valor"))
						End If

					End If

					' Advances on every allowance row, so after the loop it equals the allowance
					' count. That is the first deduction index not yet printed.
					contadorTabDesc += 1

					' Records printed here are excluded from the last query. A key is added once
					' per allowance row, so it can repeat.
					ListaVencimentos.Add(objUtilService.TryGetValue(row("PK_Vencimento"), 0))

					' Allowances with internal codes ND280 or D210 get the overtime total appended
					' when it is non-zero. For example, 12.5 hours gives " (12.5 horas)".
					If {"ND280", "D210"}.Contains(CodigoInterno) AndAlso Not QuantidadeHoras = 0 Then
						TipoAbono &= " (" & QuantidadeHoras & " horas)"
					End If

					'NIB, NIF, horario, vencimento,categoria,iban,situação fiscal, txirs,pk_pessoal
					dataT.Rows.Add(Nome, CF, Indice, VencimentoBaseX, TipoAbono, Valor, TipoDesconto, ValorDesconto, TotalReceberX, Observacoes, NumProc, HorarioSemanal, VencimentoHorario, Categoria, Iban, SituacaoFiscal, TxirsVenc, PKPessoal, listaPks(i))

				Next

				'Se tiver ficado alguma linha na tabela Descontos, tem que ser adicionada a tabela vencimentos
				For x As Integer = contadorTabDesc To tableDesc.Count - 1
					' Deduction-only row: the allowance columns are "" and 0, and the header
					' values are those of the last allowance row.
					Dim TipoDesconto As String = ""
					Dim ValorDesconto As Double = 0

					If tableDesc(x)("Desconto") Is DBNull.Value = False Then
						TipoDesconto = CStr(tableDesc(x)("Desconto"))
						Dim infoExtra = DataRows.[Try](Of String)(tableDesc(x), "ObsVencDesconto", "")
						Select Case DataRows.[Try](tableDesc(x), "TipoDesconto", 0)
							Case 100
								Dim parseInfo() As String = Split(infoExtra, " » ")
								If parseInfo.Length > 0 Then
									Dim ValorTaxaIRT As Double = objIrtService.GetTaxaIRT_PeloEscalao(Ano, parseInfo(0))
									If ValorTaxaIRT <> 0 Then
										TipoDesconto &= " (" & ValorTaxaIRT & " %)"
									End If
								End If
							Case 80 'INSS
								If TaxaFuncionario <> 0 Then
									TipoDesconto &= " (" & TaxaFuncionario & " %)"
								End If
						End Select
					End If

					If tableDesc(x)("Valor") Is DBNull.Value = False Then
						ValorDesconto = CDbl(tableDesc(x)("Valor"))
					End If

					dataT.Rows.Add(Nome, CF, Indice, VencimentoBaseX, "", 0, TipoDesconto, ValorDesconto, TotalReceberX, Observacoes, NumProc, HorarioSemanal, VencimentoHorario, Categoria, Iban, SituacaoFiscal, TxirsVenc, PKPessoal, listaPks(i))

				Next

				' Skips passes that produced no rows, such as the -1 placeholder.
				If dataT.Rows.Count = 0 Then
					Continue For
				End If

				' Pads the block to at least four rows. The loop runs from the current count up to
				' 3, so 1 row adds 3 more and 4 or more rows add none. Padding rows have
				' TotalReceber 0 and empty notes.
				For x As Integer = dataT.Rows.Count To 3
					dataT.Rows.Add(Nome, CF, Indice, VencimentoBaseX, "", 0, "", 0, 0, "", NumProc, HorarioSemanal, VencimentoHorario, Categoria, Iban, SituacaoFiscal, TxirsVenc, PKPessoal, listaPks(i))
				Next

				' Accumulates the blocks. dataT is copied and the three extra columns are added to
				' the copy, which is then merged into the table built so far. On the first pass
				' that table is the empty initial one, and DataTable.Merge adds the missing
				' columns to it by default.
				Dim registosAnteriores As DataTable = DataTableComplementar
				DataTableComplementar = dataT.Copy
				DataTableComplementar.Columns.Add("MesTexto", GetType(String))
				DataTableComplementar.Columns.Add("FF", GetType(String))
				DataTableComplementar.Columns.Add("NISS", GetType(String))

				For Each x As DataRow In DataTableComplementar.Rows
					x("MesTexto") = NomeMes
					x("FF") = FF_Texto
					' NISS comes from the last LerINSS call, which is this record's staff member,
					' or the filter's member when the record had no allowance row.
					x("NISS") = NISS
				Next

				' Rows are marked unchanged before the merge, so the returned table carries no
				' pending additions.
				DataTableComplementar.AcceptChanges()
				registosAnteriores.Merge(DataTableComplementar)
				DataTableComplementar = registosAnteriores
			Next

			'FIM MTS

				s = DALPESSOAL.DB.Select(
					DALPESSOAL.Vencimento.Columns.Pk_Vencimento,
					DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome,
					DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Indice,
					DALPESSOAL.Vencimento.Columns.VencimentoBase,
					DALPESSOAL.Vencimento.Columns.TotalReceber,
					DALPESSOAL.Vencimento.Columns.Observacoes,
					DALPESSOAL.Pessoal.Columns.Nif_MultiMoeda & " AS CF",
					DALPESSOAL.Vencimento.Columns.HorarioSemanal,
					DALPESSOAL.Vencimento.Columns.VencimentoHorario, DALPESSOAL.Pessoal.Columns.Numproc, DALPESSOAL.Pessoal.Columns.Nib,
					" CASE WHEN (ISNULL(" & DALPESSOAL.Vencimento.CategoriaProfissionalVencColumn.QualifiedName & ",'') = '') THEN " & DALPESSOAL.CategoriaProfissional.CategoriaColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI ELSE " & DALPESSOAL.Vencimento.CategoriaProfissionalVencColumn.QualifiedName & " COLLATE SQL_Latin1_General_CP1_CI_AI END AS Categoria",
					DALPESSOAL.EstadosCivi.Columns.Pk_EstadoCivil,
					DALPESSOAL.Pessoal.Columns.Numfil, DALPESSOAL.Pessoal.Columns.Numtit,
					DALPESSOAL.Vencimento.Columns.TaxaIRSVencimento,
					DALPESSOAL.Vencimento.Columns.SitFiscal_EstadoCivil,
					DALPESSOAL.Vencimento.Columns.SitFiscal_Titulares,
					DALPESSOAL.Vencimento.Columns.SitFiscal_Dependentes,
					DALPESSOAL.Pessoal.NfildefColumn.QualifiedName,
					DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName, DALPESSOAL.Pessoal.IbanColumn.QualifiedName, DALPESSOAL.Pessoal.Swift_BicColumn.QualifiedName, DALPESSOAL.Pessoal.Iban_MultiMoedaColumn.QualifiedName, DALPESSOAL.Pessoal.Swift_Bic_MultiMoedaColumn.QualifiedName, DALPESSOAL.Vencimento.FonteFinanciamentoColumn.QualifiedName).From(DALPESSOAL.Vencimento.Schema).InnerJoin(DALPESSOAL.Pessoal.Pk_PessoalColumn, DALPESSOAL.Vencimento.Fk_PessoalColumn).LeftOuterJoin(DALPESSOAL.CategoriaProfissional.Pk_CategoriaProfissionalColumn, DALPESSOAL.Pessoal.Id_CategoriaColumn).LeftOuterJoin(DALPESSOAL.EstadosCivi.Pk_EstadoCivilColumn, DALPESSOAL.Pessoal.Id_EstadoCivilColumn).BuildSqlStatement()
				' Picks the month's salary records not already printed, meaning those with no
				' non-zero allowance. Each one becomes a header-only block.
				s &= " WHERE (" & DALPESSOAL.Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & DALPESSOAL.Vencimento.Columns.Ano & " = @Ano) AND (" & DALPESSOAL.Vencimento.Columns.Mes & " = @Mes) AND (" & DALPESSOAL.Vencimento.Columns.Pk_Vencimento & " NOT IN " & BuildIN(ListaVencimentos, "") & ") "
				' Uses the saved filter, because PKPessoal may have been overwritten in the loop
				' above.
				If PKPessoalFiltro <> 0 Then
					s &= "AND (" & DALPESSOAL.Vencimento.Columns.Fk_Pessoal & " = @PKPessoal) "
				End If
				If FF <> 0 Then
					s &= "AND (" & DALPESSOAL.Vencimento.Columns.FonteFinanciamento & " = @FF) "
				End If
				s &= "ORDER BY " & DALPESSOAL.Tables.Vencimento & "." & DALPESSOAL.Vencimento.Columns.Nome & " "

				Dim Tabela3 = New DataSet()
				Tabela3.Tables.Add(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, s, SQL.Parameter("IDEscola", IDEscola),
																				SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("FF", FF), SQL.Parameter("PKPessoal", PKPessoal)))

				' Each remaining record produces one row carrying its total and notes, followed by
				' three padding rows with TotalReceber 0.
				For Each rowVenc As DataRow In Tabela3.Tables(0).Rows

					Dim PKVencimento As Integer = rowVenc.[Try]("PK_Vencimento", 0)
					Dim PKPessoalVenc As Integer = rowVenc.[Try]("PK_Pessoal", 0)
					' INSS data is re-read so the NISS column matches this staff member. Overtime
					' is not used in this branch.
					LerINSS(PKPessoalVenc)

					Dim Nome As String = objUtilService.TryGetValue(rowVenc("Nome"), "")
					Dim CF As String = objUtilService.TryGetValue(rowVenc("CF"), "")
					Dim Indice As String = objUtilService.TryGetValue(rowVenc("Indice"), "")
					Dim VencimentoBase As Double = objUtilService.TryGetValue(rowVenc("VencimentoBase"), 0.0)
					Dim Observacoes As String = objUtilService.TryGetValue(rowVenc("Observacoes"), "")
					Dim TotalReceber As Double = objUtilService.TryGetValue(rowVenc("TotalReceber"), 0.0)
					Dim NumProc As Integer = objUtilService.TryGetValue(rowVenc("NumProc"), 0)
					Dim HorarioSemanal As Double = objUtilService.TryGetValue(rowVenc("HorarioSemanal"), 0.0)
					Dim VencimentoHorario As Double = objUtilService.TryGetValue(rowVenc("VencimentoHorario"), 0.0)

					Dim Iban As String = objUtilService.TryGetValue(rowVenc("Iban_MultiMoeda"), "")
					If Trim(Iban) = "" Then
						Iban = objUtilService.TryGetValue(rowVenc("Iban"), "")
					End If

					Dim Categoria As String = objUtilService.TryGetValue(rowVenc("Categoria"), "")

					Dim SitFiscalEstadoCivil As String = DataRows.[Try](Of String)(rowVenc, "SitFiscal_EstadoCivil", "")
					Dim SitFiscalTitulares As Integer = DataRows.[Try](rowVenc, "SitFiscal_Titulares", 0)
					Dim SitFiscalDependentes As Integer = DataRows.[Try](rowVenc, "SitFiscal_Dependentes", 0)

					Dim situacaoFiscal As String = ""
					Dim FF_Texto As String = "FF" & DataRows.[Try](Of String)(rowVenc, "FonteFinanciamento", "0")

					If Trim(SitFiscalEstadoCivil) <> "" Then
						situacaoFiscal = SitFiscalEstadoCivil & " / " & SitFiscalTitulares & " Titular(es)"
						Select Case SitFiscalDependentes
							Case 0
								situacaoFiscal &= " / Sem Dependentes"
							Case Else
								situacaoFiscal &= " / " & SitFiscalDependentes & " Dependente(s)"
						End Select
					Else
						Dim EstadoCivil As String = ""
						Select Case objUtilService.TryGetValue(rowVenc("Pk_EstadoCivil"), 0)
							Case 1, 5
								EstadoCivil = "Casado(a)"
							Case Else
								EstadoCivil = "Não Casado(a)"
						End Select
						situacaoFiscal = EstadoCivil & " / " & objUtilService.TryGetValue(rowVenc("Numtit"), 0) & " Titular(es)"

						Dim NumeroDependentes As Integer = DataRows.[Try](rowVenc, "NumFil", 0) + DataRows.[Try](rowVenc, "Nfildef", 0)
						Select Case NumeroDependentes
							Case 0
								situacaoFiscal &= " / Sem Dependentes"
							Case Else
								situacaoFiscal &= " / " & NumeroDependentes & " Dependente(s)"
						End Select

					End If

					Dim VTaxaHelper As Double = 0
					Dim VTaxaHelperVenc As String = ""

					' The rate lookup only runs when the tax number is non-empty and made only of
					' digits, because it is placed inside quotes in the Select filter. "12345" is
					' looked up, while "12A" matches the Like pattern and gets no rate.
					Dim rowHelp = If(CF <> "" AndAlso Not CF Like "*[!0-9]*", tabelaTaxas.Tables(0).Select("CF = '" & CF & "'").FirstOrDefault, Nothing)

					If rowHelp IsNot Nothing Then
						' The IR-deduction rate replaces the salary IRS rate when it is greater
						' than 0. The rate is shown multiplied by 100 and rounded to 2 decimals,
						' so 0.125 prints as 12.5 followed by " %". A rate of 0 leaves TxIRS
						' empty.
						Dim VencTaxa As Double = rowHelp.[Try](Of Double)("Taxa", 0.0)
						VTaxaHelper = VencTaxa

						Dim valTaxaDescontos As Double = rowHelp.[Try](Of Double)("TaxaIRSDescontos", 0.0)
						If valTaxaDescontos > 0.0 Then
							VTaxaHelper = valTaxaDescontos
						End If

					End If
					If VTaxaHelper <> 0 Then
						VTaxaHelperVenc = CStr(Math.Round(VTaxaHelper * 100, 2)) & " %"
					End If

					' dataT is cleared for each staff member in this branch, and each copy is
					' merged into the result. Padding brings each staff member to four rows.
					dataT.Rows.Clear()
					dataT.Rows.Add(Nome, CF, Indice, VencimentoBase, "", 0, "", 0, TotalReceber, Observacoes, NumProc, HorarioSemanal, VencimentoHorario, Categoria, Iban, situacaoFiscal, VTaxaHelperVenc, PKPessoalVenc, PKVencimento)

					For x As Integer = dataT.Rows.Count To 3
						dataT.Rows.Add(Nome, CF, Indice, VencimentoBase, "", 0, "", 0, 0, "", NumProc, HorarioSemanal, VencimentoHorario, Categoria, Iban, situacaoFiscal, VTaxaHelperVenc, PKPessoalVenc, PKVencimento)
					Next

					' Same accumulation as the main loop: copy, add the three columns, fill them,
					' then merge into the rows built so far.
					Dim linhasAnteriores As DataTable = DataTableComplementar
					DataTableComplementar = dataT.Copy
					DataTableComplementar.Columns.Add("MesTexto", GetType(String))
					DataTableComplementar.Columns.Add("FF", GetType(String))
					DataTableComplementar.Columns.Add("NISS", GetType(String))

					For Each x As DataRow In DataTableComplementar.Rows
						x("MesTexto") = NomeMes
						x("FF") = FF_Texto
						x("NISS") = NISS
					Next

					DataTableComplementar.AcceptChanges()
					linhasAnteriores.Merge(DataTableComplementar)
					DataTableComplementar = linhasAnteriores

				Next

			'ALTERO A CATEGORIA PRESTADOR DE SERVIÇO PARA NÃO TER VENCIMENTO BASE MAS PRESTAÇÃO DE SERVIÇO E SÓ E EXECUTADO SE LA HA REGISTOS
			For Each myRowScat As DataRow In DataTableComplementar.Select("Categoria = 'Prestadores de Serviço'")
				If DataRows.[Try](myRowScat, "TipoAbono").Contains("Vencimento Base") Then
					myRowScat("TipoAbono") = Replace(DataRows.[Try](Of String)(myRowScat, "TipoAbono", ""), "Vencimento Base", "Prestação de Serviços")
				End If

				If DataRows.[Try](myRowScat, "TipoDesconto") = "IRT" Then
					myRowScat("TipoDesconto") = "IRT B"
				End If

			Next

			' Blocks from the main loop come first, in the order of their salary record keys,
			' followed by the header-only blocks in name order.
			Return DataTableComplementar

	End Function

End Class
End Namespace
