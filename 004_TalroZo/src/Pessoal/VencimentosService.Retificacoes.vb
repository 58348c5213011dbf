' Corrects small rounding differences in the stored monthly salary (Vencimento) of one person for
' a given year, month and funding source, and records an extra-operation description against a
' salary. Each correction routine runs one joined query, filtered by rubric type and CGA codes, to
' find the salary and its related rows. When the difference lies between -1 and 1, it writes that
' difference into the base or holiday tables, the IR taxable value and the allowance row. Only
' then does it recompute TotalAbonos and TotalReceber from the sum of all allowance rows, because
' that sum must include the allowance value it has just saved. The main-rubric routine works out
' its own difference and subtracts it; the holiday routine takes the difference from its caller
' and adds it.
Imports SubSonic
Imports System.Linq

Imports InovarDal
Imports InovarDal.DALPESSOAL


Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.UtilService
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOs.DTOVencimentoAbono

Imports Telerik.Reporting

Imports MilaLia.Core.Extensions

Namespace Pessoal
	Partial Public Class VencimentosService


#Region "Função Auxiliares"

#Region "Check AcertosValoresFerias por RetificacaoValorSemFF"


		''' <summary>
		''' Acerto do Valor da Rubrica Principal 
		''' </summary>
		Private Sub CheckRetificacaoValorRubricaPrincipal2FF(ByVal PKPessoal As Integer, ByVal FF As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal LogUtilizadorIP As String)
			Dim ds As New DataSet
			Dim UtilService As New UtilService


			' The inner joins keep only salaries that have an allowance row, a base row, a
			' holiday/Christmas subsidy row and a CGA discount row. The filters keep
			' non-retroactive IRS-taxed rubrics with CGA situation code "01", movement 0 and
			' register "0101". When several rows match, only the first one is used below.
			ds = DB.Select(Vencimento.Columns.Pk_Vencimento, VencimentosAbono.Columns.Pk_VencimentoAbono, VencimentosAbono.ValorColumn.QualifiedName, VencimentosBase.Columns.Pk_VencimentoBase, VencimentosBase.VencimentoColumn.QualifiedName, VencimentosBase.ValorProcessarColumn.QualifiedName,
		   VencimentosDescontosCGA.RemuneracaoColumn.QualifiedName, VencimentosSubFeriasNatal.Columns.Pk_VencimentoSubFeriasNatal, VencimentosSubFeriasNatal.VencimentoBaseNatalColumn.QualifiedName).From(Vencimento.Schema). _
			InnerJoin(VencimentosAbono.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).InnerJoin(VencimentosBase.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).InnerJoin(VencimentosSubFeriasNatal.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).InnerJoin(VencimentosDescontosCGA.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).InnerJoin(TabelaRubrica.Pk_TabelaRubricaColumn, VencimentosAbono.Fk_AbonoColumn). _
			InnerJoin(CodigosSituacaoCGA.Pk_CodigoSituacaoCGAColumn, VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn). _
			Where(Vencimento.Columns.Fk_Pessoal).IsEqualTo(PKPessoal).And(Vencimento.Columns.Ano).IsEqualTo(Ano).And(Vencimento.Columns.Mes).IsEqualTo(Mes). _
			And(Vencimento.Columns.FonteFinanciamento).IsEqualTo(FF).And(TabelaRubrica.Columns.Retroactivo).IsEqualTo(0).And(TabelaRubrica.Columns.TipoAbono).IsEqualTo(eTipoAbono.TRIBUTACAO_IRS).And(CodigosSituacaoCGA.Columns.Codigo).IsEqualTo("01").And(VencimentosDescontosCGA.Columns.CodigoMovimento).IsEqualTo(0).And(VencimentosDescontosCGA.Columns.CodigoRegisto).IsEqualTo("0101").ExecuteDataSet()

			If ds.Tables(0).Rows.Count <> 0 Then



				Dim PKVencimento As Integer = UtilService.TryGetValue(Of Integer)(ds.Tables(0).Rows(0).Item("Pk_Vencimento"), 0)
				Dim PKVencimentoBase As Integer = UtilService.TryGetValue(Of Integer)(ds.Tables(0).Rows(0).Item("Pk_VencimentoBase"), 0)
				Dim PKVencimentoSubFeriasNatal As Integer = UtilService.TryGetValue(Of Integer)(ds.Tables(0).Rows(0).Item("Pk_VencimentoSubFeriasNatal"), 0)

				Dim PKVencimentoAbono As Integer = UtilService.TryGetValue(Of Integer)(ds.Tables(0).Rows(0).Item("Pk_VencimentoAbono"), 0)

				Dim VencimentoRubricaPrincipal As Double = UtilService.TryGetValue(Of Double)(ds.Tables(0).Rows(0).Item("Vencimento"), 0)

				Dim VencimentoProcessar As Double = UtilService.TryGetValue(Of Double)(ds.Tables(0).Rows(0).Item("ValorProcessar"), 0)

				Dim Remuneração As Double = UtilService.TryGetValue(Of Double)(ds.Tables(0).Rows(0).Item("Remuneracao"), 0)

				Dim VencimentoBaseNatal As Double = UtilService.TryGetValue(Of Double)(ds.Tables(0).Rows(0).Item("VencimentoBaseNatal"), 0)

				' The correction runs only when the base Vencimento equals ValorProcessar and that
				' amount differs from the CGA Remuneracao.
				If VencimentoRubricaPrincipal = VencimentoProcessar Then


					If VencimentoProcessar <> Remuneração Then
						Dim Dif As Double
						' Dif is positive when the processed value is higher. For example,
						' ValorProcessar 1000.01 with Remuneracao 1000.00 gives Dif 0.01, which is
						' then subtracted everywhere so the tables end at 1000.00.
						Dif = VencimentoProcessar - Remuneração

						If Dif <> 0 Then
							'Corrigir Montantes apenas com Diferença de (menos) 1 Cêntimo para o Mais ou para o Menos
							If Dif <= 1 Then
								' Both bounds are inclusive, so a Dif from -1 to 1 is corrected
								' and any larger difference leaves every table unchanged.
								If Dif >= -1 Then

									'Acerto nas Tabelas
									'1)Tabela VencimentosBase
									Dim VB As New VencimentosBase(PKVencimentoBase)
									If VB.IsNew = False Then

										' Both base fields move by the same Dif, so they stay
										' equal to each other after the correction; each result
										' goes through Arredonda with 2.
										VB.Vencimento = Arredonda(VB.Vencimento - Dif, 2)
										VB.ValorProcessar = Arredonda(VB.ValorProcessar - Dif, 2)
										VB.Save(LogUtilizadorIP)

									End If

									'1) Retirar diferença à Tabela VencimentosSubFeriasNatal

									'2)Tabela VencimentosDescontosIR
									Dim VDIR As VencimentosDescontosIR

									' The comparison uses the ValorProcessar read by the query,
									' not the value just saved, so the Christmas base is only
									' adjusted when it matched the original processed value.
									If (VencimentoProcessar = VencimentoBaseNatal) Then
										Dim VSFN As New VencimentosSubFeriasNatal(PKVencimentoSubFeriasNatal)
										If VSFN.IsNew = False Then

											VSFN.VencimentoBaseNatal = Arredonda(VSFN.VencimentoBaseNatal - Dif, 2)
											VSFN.Save(LogUtilizadorIP)

										End If
									End If

									' The IR row is loaded by its Fk_Vencimento rather than by
									' primary key; it is not part of the query, so when it is
									' missing this step is simply skipped.
									VDIR = New VencimentosDescontosIR(VencimentosDescontosIR.Columns.Fk_Vencimento, PKVencimento)
									If VDIR.IsNew = False Then

										' A zero taxable value is left at zero instead of being
										' pushed to -Dif.
										If VDIR.ValorTributavelCorrenteAno <> 0 Then
											VDIR.ValorTributavelCorrenteAno = Arredonda(VDIR.ValorTributavelCorrenteAno - Dif, 2)
											VDIR.Save(LogUtilizadorIP)

										End If
									End If

									'3) Tabela VencimentosAbonos
									Dim VA As VencimentosAbono

									VA = New VencimentosAbono(PKVencimentoAbono)
									If VA.IsNew = False Then
										VA.Valor = Arredonda(VA.Valor - Dif, 2)
										VA.Save(LogUtilizadorIP)
									End If

									'4) Atualizar o Vencimento.TotalAbonos/ TotalReceber 
									Dim ds2 As DataSet = DB.Select(New Aggregate(VencimentosAbono.ValorColumn, "Total", AggregateFunction.Sum)). _
									 From(VencimentosAbono.Schema). _
									 Where(VencimentosAbono.Columns.Fk_Vencimento).IsEqualTo(PKVencimento). _
									 ExecuteDataSet()

									' The sum covers every allowance row of this salary, including
									' the one adjusted above. TotalReceber is the new total minus
									' the stored TotalDescontos; for example, a total of 1500.00
									' with discounts of 300.00 gives 1200.00.
									If ds2.Tables(0).Rows.Count <> 0 Then
										Dim Total As Double = UtilService.TryGetValue(Of Double)(ds2.Tables(0).Rows(0).Item("Total"), 0)

										Dim newVD As New Vencimento(PKVencimento)

										If newVD.IsNew = False Then
											newVD.TotalAbonos = Arredonda(Total, 2)

											newVD.TotalReceber = Arredonda(Total - newVD.TotalDescontos, 2)
											newVD.Save(LogUtilizadorIP)
										End If
									End If

								End If
							End If
						End If
					End If


				End If
			End If


		End Sub


		''' <summary>
		''' Acerto do Abono das Ferias
		''' </summary>
		Private Sub CheckRetificacaoValorFerias2FF(ByVal PKPessoal As Integer, ByVal FF As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal Dif As Double, ByVal LogUtilizadorIP As String)
			Dim ds As New DataSet
			Dim UtilService As New UtilService

			' Same shape as the main-rubric query, but it selects the FERIAS rubric with CGA code
			' "30" and register "3030", and it does not join VencimentosBase.
			ds = DB.Select(Vencimento.Columns.Pk_Vencimento, VencimentosAbono.Columns.Pk_VencimentoAbono, VencimentosAbono.ValorColumn.QualifiedName,
		   VencimentosDescontosCGA.RemuneracaoColumn.QualifiedName, VencimentosSubFeriasNatal.Columns.Pk_VencimentoSubFeriasNatal, VencimentosSubFeriasNatal.VencimentoBaseNatalColumn.QualifiedName).From(Vencimento.Schema). _
			InnerJoin(VencimentosAbono.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).InnerJoin(VencimentosSubFeriasNatal.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).InnerJoin(VencimentosDescontosCGA.Fk_VencimentoColumn, Vencimento.Pk_VencimentoColumn).InnerJoin(TabelaRubrica.Pk_TabelaRubricaColumn, VencimentosAbono.Fk_AbonoColumn). _
			InnerJoin(CodigosSituacaoCGA.Pk_CodigoSituacaoCGAColumn, VencimentosDescontosCGA.Fk_CodigoSituacaoCGAColumn). _
			Where(Vencimento.Columns.Fk_Pessoal).IsEqualTo(PKPessoal).And(Vencimento.Columns.Ano).IsEqualTo(Ano).And(Vencimento.Columns.Mes).IsEqualTo(Mes). _
			And(Vencimento.Columns.FonteFinanciamento).IsEqualTo(FF).And(TabelaRubrica.Columns.Retroactivo).IsEqualTo(0).And(TabelaRubrica.Columns.TipoAbono).IsEqualTo(eTipoAbono.FERIAS).And(CodigosSituacaoCGA.Columns.Codigo).IsEqualTo("30").And(VencimentosDescontosCGA.Columns.CodigoMovimento).IsEqualTo(0).And(VencimentosDescontosCGA.Columns.CodigoRegisto).IsEqualTo("3030").ExecuteDataSet()

			If ds.Tables(0).Rows.Count <> 0 Then


				Dim PKVencimento As Integer = UtilService.TryGetValue(Of Integer)(ds.Tables(0).Rows(0).Item("Pk_Vencimento"), 0)
				Dim PKVencimentoSubFeriasNatal As Integer = UtilService.TryGetValue(Of Integer)(ds.Tables(0).Rows(0).Item("Pk_VencimentoSubFeriasNatal"), 0)
				Dim PKVencimentoAbono As Integer = UtilService.TryGetValue(Of Integer)(ds.Tables(0).Rows(0).Item("Pk_VencimentoAbono"), 0)

				' Dif comes from the caller and is added rather than subtracted, so a positive Dif
				' raises the holiday amounts; the same -1 to 1 inclusive window applies.
				If Dif <> 0 Then
					'Corrigir Montantes apenas com Diferença de (menos) 1 Cêntimo para o Mais ou para o Menos
					If Dif <= 1 Then
						If Dif >= -1 Then

							'Acerto nas Tabelas
							'1)Tabela VencimentosSubFeriasNatal
							Dim VSFN As New VencimentosSubFeriasNatal(PKVencimentoSubFeriasNatal)
							If VSFN.IsNew = False Then

								' A zero TotalF ends the whole routine, so the IR row, the
								' allowance and the totals are all left untouched. A missing
								' subsidy row does not stop the routine, and the later steps still
								' run.
								If VSFN.TotalF = 0 Then
									Exit Sub
								End If

								VSFN.TotalF = Arredonda(VSFN.TotalF + Dif, 2)
								VSFN.Save(LogUtilizadorIP)

							End If

							'2)Tabela VencimentosDescontosIR
							Dim VDIR As VencimentosDescontosIR
							VDIR = New VencimentosDescontosIR(VencimentosDescontosIR.Columns.Fk_Vencimento, PKVencimento)
							If VDIR.IsNew = False Then

								If VDIR.ValorTributavelCorrenteAno <> 0 Then
									VDIR.ValorTributavelCorrenteAno = Arredonda(VDIR.ValorTributavelCorrenteAno + Dif, 2)
									VDIR.Save(LogUtilizadorIP)

								End If
							End If

							'3) Tabela VencimentosAbonos
							Dim VA As VencimentosAbono

							VA = New VencimentosAbono(PKVencimentoAbono)
							If VA.IsNew = False Then
								VA.Valor = Arredonda(VA.Valor + Dif, 2)
								VA.Save(LogUtilizadorIP)
							End If

							'4) Atualizar o Vencimento.TotalAbonos/ TotalReceber 
							Dim ds99 As DataSet = DB.Select(New Aggregate(VencimentosAbono.ValorColumn, "Total", AggregateFunction.Sum)). _
							 From(VencimentosAbono.Schema). _
							 Where(VencimentosAbono.Columns.Fk_Vencimento).IsEqualTo(PKVencimento). _
							 ExecuteDataSet()

							' Recomputing after the allowance save keeps TotalAbonos equal to the
							' sum of the allowance rows, and TotalReceber equal to that sum minus
							' TotalDescontos.
							If ds99.Tables(0).Rows.Count <> 0 Then
								Dim Total As Double = UtilService.TryGetValue(Of Double)(ds99.Tables(0).Rows(0).Item("Total"), 0)

								Dim newVD As New Vencimento(PKVencimento)

								If newVD.IsNew = False Then
									newVD.TotalAbonos = Arredonda(Total, 2)

									newVD.TotalReceber = Arredonda(Total - newVD.TotalDescontos, 2)
									newVD.Save(LogUtilizadorIP)
								End If
							End If

						End If
					End If
				End If

			End If

		End Sub


#End Region


#Region "Inseri Operações Extra"

		''' <summary>
		''' Loads the extra-operations row linked to this salary through Fk_Vencimento and
		''' overwrites every field, including Descricao. A salary therefore keeps one such row here:
		''' an existing row is replaced, and when none exists Save creates a new one.
		''' </summary>
		Public Sub GravaVencimento_OperacoesExtra(PKVencimento As Int32, FKPessoal As Int32, Ano As Int32, Mes As Int32, FF As Int32, Descricao As String, UtilizadorLOG As String)
			Dim newVencOperacoesExtra As New VencimentosOperacoesExtra(VencimentosOperacoesExtra.Columns.Fk_Vencimento, PKVencimento)

			newVencOperacoesExtra.Fk_Pessoal = FKPessoal
			' Set explicitly because a row that was not found carries no Fk_Vencimento of its own.
			newVencOperacoesExtra.Fk_Vencimento = PKVencimento
			newVencOperacoesExtra.Ano = Ano
			newVencOperacoesExtra.Mes = Mes
			newVencOperacoesExtra.Ff = FF
			newVencOperacoesExtra.Descricao = Descricao


			newVencOperacoesExtra.Save(UtilizadorLOG)
		End Sub

#End Region


#End Region


	End Class

End Namespace
