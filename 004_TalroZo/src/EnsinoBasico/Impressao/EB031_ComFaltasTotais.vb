#Region "Imports"

Imports System.Linq
Imports InovarDal
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

#End Region

Namespace EnsinoBasico.Impressao
	''' <summary>
	''' Serviço de dados para a criação de uma "Pauta Com Faltas Totais". Relatório EB031.
	''' </summary>
	''' <remarks></remarks>
	Public Class EB031_ComFaltasTotais

		''' <summary>
		''' Listagem de dados para uma pauta com faltas totais.
		''' </summary>
		''' <param name="pkTurma">Turma para impressão de pauta</param>
		''' <param name="periodo">Periodo/Semestre para impressão de pauta</param>
		''' <param name="lDisciplinas">Lista de Disciplinas a apresentar na pauta.</param>
		''' <param name="ordemProcesso">True para ordenar a Pauta por Ordem de Processo. False para ordena-la pelo Num Almunos.</param>
		''' <param name="ordenarAlfa">Quando true altera a ordenação para ordem alfabética</param>
		''' <param name="dadosTrancados">Quando true trata os dados a trancados</param>
		''' <returns></returns>
		''' <remarks></remarks>
		<Obsolete("Usar Listar com as datas do período explicitas. Este overload carrega as configurações da Turma para verificar se usa semestres e usar as datas configuradas")>
		Public Function Listar(pkTurma As Integer, periodo As Integer, lDisciplinas As IEnumerable(Of DTODisciplinasTurma), ordemProcesso As Boolean, faltasPorPeriodo As Boolean, ByVal anoLectivo As Integer, lDatasPeriodo As List(Of Date), ordenarAlfa As Boolean, dadosTrancados As Boolean, ByVal acores As Boolean, notasEAlineas As Boolean, formatoNome As FormatoNomeAluno, preencherAverbamentos As Boolean) As DataTable
			' This overload only resolves the period dates from the class configuration and then
			' delegates.
			Dim dadosPeriodo As DadosPeriodoParaPautas = Helper.GetDatasSemestresOuPeriodos(pkTurma, periodo, lDatasPeriodo, faltasPorPeriodo)

			Return Listar(pkTurma, periodo, dadosPeriodo.DataInicioPeriodo, dadosPeriodo.DataInicio, dadosPeriodo.DataTermo, dadosPeriodo.DataMaxSituacaoEF, lDisciplinas, ordemProcesso, anoLectivo, ordenarAlfa, dadosTrancados, acores, notasEAlineas, formatoNome, preencherAverbamentos)
		End Function

		''' <summary>
		''' Listagem de dados para uma pauta com faltas totais.
		''' </summary>
		''' <param name="pkTurma">Turma para impressão de pauta</param>
		''' <param name="periodo">Periodo/Semestre para impressão de pauta</param>
		''' <param name="dataInicioPeriodo">Data Início do Período</param>
		''' <param name="dataInicioFaltas">Data Início para cálculo de Faltas no Período/Semestre</param>
		''' <param name="dataTermo">Data Fim do Período/Semestre</param>
		''' <param name="lDisciplinas">Lista de Disciplinas a apresentar na pauta.</param>
		''' <param name="ordemProcesso">True para ordenar a Pauta por Ordem de Processo. False para ordena-la pelo Num Almunos.</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function Listar(pkTurma As Integer, periodo As Integer, dataInicioPeriodo As Date, dataInicioFaltas As Date, dataTermo As Date, maxDataSituacaoEF As Date, lDisciplinas As IEnumerable(Of DTODisciplinasTurma), ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean, dadosTrancados As Boolean, acores As Boolean, notasEAlineas As Boolean, formatoNome As FormatoNomeAluno, preencherAverbamentos As Boolean) As DataTable
			Dim UListar As New GLOBAL_.UtilService()
			Dim sMListar As New MatriculasNovoLayoutService()
			Dim sFListar As New FaltasServiceNovoLayout()
			Dim uService As New UtilService()
			Dim mService As New MatriculaService
			Dim eService As New ExamesService
			Dim lAveramentoTT As New List(Of Integer)


			'============================================
			'Variáveis para Legendas de Nota e de Alinea
			'============================================
			Dim hashNotaLegenda As New Dictionary(Of String, Integer)
			Dim lNotasAFiltrar As New List(Of String)

			'============================================
			' Cria os dados da Tabela
			'============================================
			Dim dtRetorno As New DataTable

			dtRetorno.Columns.Add("Num_Matricula", GetType(String))
			dtRetorno.Columns.Add("Nome", GetType(String))

			' Five columns per subject are numbered from 1 in lDisciplinas order. The row loop
			' enumerates lDisciplinas again, so it must yield the same order every time.
			Dim numDisciplinas = lDisciplinas.Count
			For i = 1 To numDisciplinas
				dtRetorno.Columns.Add("FI" & i, GetType(String))
				dtRetorno.Columns.Add("FT" & i, GetType(String))
				dtRetorno.Columns.Add("NV" & i, GetType(String))
				dtRetorno.Columns.Add("Positiva" & i, GetType(Integer))
				dtRetorno.Columns.Add("AL" & i, GetType(String))
			Next

			dtRetorno.Columns.Add("Averbamentos", GetType(String))
			dtRetorno.Columns.Add("Num_Processo", GetType(String))
			dtRetorno.Columns.Add("Alineas", GetType(String))
			dtRetorno.Columns.Add("LegendaNotas", GetType(String))
			dtRetorno.Columns.Add("NomeCompleto", GetType(String))
			dtRetorno.AcceptChanges()

			'=============================================================================
			' Obtém as PKs das Matriculas (TableQuery)
			'=============================================================================
			Dim sMatriculas = DALENSINOBASICO.DB.Select(
				New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, "PK_Matricula", SubSonic.AggregateFunction.GroupBy),
				New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_AlunoColumn, "IDAluno", SubSonic.AggregateFunction.GroupBy),
				New SubSonic.Aggregate(DALENSINOBASICO.Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", SubSonic.AggregateFunction.GroupBy),
				New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", SubSonic.AggregateFunction.Min),
				New SubSonic.Aggregate(DALENSINOBASICO.Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", SubSonic.AggregateFunction.Max),
				New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_TurmaColumn, SubSonic.AggregateFunction.GroupBy),
				New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_NivelColumn, "IDNivel", SubSonic.AggregateFunction.GroupBy),
				New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", SubSonic.AggregateFunction.GroupBy),
				New SubSonic.Aggregate(DALENSINOBASICO.Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", SubSonic.AggregateFunction.GroupBy),
				New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", SubSonic.AggregateFunction.GroupBy),
				New SubSonic.Aggregate(DALENSINOBASICO.Matricula.Fk_AlineaAverbamentoColumn, "IDAlineaAverbamento", SubSonic.AggregateFunction.GroupBy),
				DALENSINOBASICO.Matricula.AlunoPIEFColumn.Group("PIEF"),
				DALENSINOBASICO.Matricula.DataConclusaoPIEFColumn.Group("DataConclusaoPIEF")
				).From(DALENSINOBASICO.Matricula.Schema).Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma) _
				.And(DALENSINOBASICO.Matricula.Columns.DataMatricula).IsLessThanOrEqualTo(dataTermo).ExecuteDataSet.Tables(0)

			'=============================================================================
			' Configura Listas Matriculas
			'=============================================================================
			Dim lMatriculas = sMatriculas.Distinct("PK_Matricula")
			Dim lDiscPks As List(Of Integer) = lDisciplinas.Select(Function(x) x.PK_Disciplina).ToList
			Dim lOfertasCurPks As List(Of Integer) = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList

			'=============================================================================
			' Obtém todos os IDs dos Alunos (IdentAluno)
			'=============================================================================
			Dim hashAluno As Dictionary(Of Integer, DALIDENT.IdentAluno) = UtilService.DaIdentAlunos(sMatriculas.Distinct("IDAluno"))

			'=============================================================================
			' Obtém a Lista de Situações que terá que mostrar
			'=============================================================================
			Dim lSituacoesLinhaMatricula = sMListar.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lOfertasCurPks, 1)

			'=============================================================================
			' Obtém a Lista de Faltas
			'=============================================================================
			Dim sFaltas = sFListar.DaListaNumeroFaltasPorPeriodo(lMatriculas, dataInicioFaltas, dataTermo, lDiscPks, periodo, False, False)
			'=============================================================================
			' Obtém a Lista de Notas / alíneas
			'=============================================================================
			Dim sNotas = sMListar.DaListaNotasEAlineasPorMatriculasEDisciplinas(lDiscPks, lMatriculas, periodo)

			'=============================================================================
			' Obtém os dados da Assiduidade do Aluno
			'=============================================================================
			Dim hashSituacao As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = UtilService.HashSituacao(sMatriculas.Distinct("IDSituacao"))

			' This always reads the configuration whose Fk_Escola is 1, whatever the class.
			Dim configuracao As New DALENSINOBASICO.Configuracao(DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)

			Dim hashNomeAluno = GLOBAL_.AlunoService.GetNomeAlunoFormatado(hashAluno.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)

			'=============================================================================
			' Cria as linhas da Tabela
			'=============================================================================
			Dim nivelEnsino As Integer = New TurmaService().DaIDNivelEnsinoPelaTurma(pkTurma)
			' With dadosTrancados, empty cells show "--" instead of "".
			Dim valBrancos As String = If(dadosTrancados, "--", "")
			For Each x As DataRow In sMatriculas.Rows
				' A missing conclusion date defaults to 1 Jan 1900 before checking whether a PIEF
				' student belongs on this period's sheet.
				Dim lDeveAparecer As Boolean = mService.VerificaSeAlunoPIEFDeveAparecerNaPauta(x.Try("PIEF", False), x.Try("DataConclusaoPIEF", New Date(1900, 1, 1)), dataInicioPeriodo)
				If Not lDeveAparecer Then
					Continue For
				End If

				' A null situation date becomes 1 Jan 1900, which the EData checks below treat as
				' no date.
				Dim valData As Date = x.Try("DataSituacao", New Date(1900, 1, 1))
				Dim PkSituacao As Integer = x.Try("IDSituacao", 0)
				' Comparing dates only means a transfer dated on the last day of the term keeps
				' the student on the sheet. Any earlier date drops the student entirely.
				If (PkSituacao = 11) AndAlso (valData.Date < dataTermo.Date) Then
					' Transferência s/ Concluir
					Continue For
				End If


				Dim pkMat As Integer = x("PK_Matricula")
				Dim pkAlin As Integer = 0
				If x("IDAlineaAverbamento") IsNot DBNull.Value Then pkAlin = x("IDAlineaAverbamento")

				Dim lPeriodos As List(Of Integer) = mService.Get_PeriodosQueDataMatriculaAbrange(pkMat)
				Dim aluno1 As DALIDENT.IdentAluno = hashAluno(x("IDAluno"))

				'===============================================================================
				' Linha da Tabela
				'===============================================================================
				Dim linha As New List(Of String)
				'Preenche Base da Linha
				Dim numOrdem As String = UListar.TryGetValue(Of String)(x("NumeroOrdem"), "0")
				If ordemProcesso Then
					numOrdem = aluno1.NumeroProcesso
				End If
				' An order or process number of "0" is shown as valBrancos.
				linha.Add(If(numOrdem = "0", valBrancos, numOrdem))
				linha.Add(hashNomeAluno(aluno1.Pk_IdentAluno))

				Dim aLineaAverbAdmit$ = ""
				If UListar.TryGetValue(Of Boolean)(x("NaoAvaliacao"), False) Then
					Dim oMotivoSujeitoaAvaliacao As New DALENSINOBASICO.MotivoNaoSujeitoAvaliacao(x.Try("IDNaoAval", 0))
					aLineaAverbAdmit = oMotivoSujeitoaAvaliacao.Motivo
				End If

				'===============================================================================
				' Para cada Disciplina
				'===============================================================================
				For Each d As DTODisciplinasTurma In lDisciplinas
					Dim notaD$ = valBrancos
					Dim numFI As Integer = 0
					Dim numFT As Integer = 0
					Dim indTipoSitMatDisc As Integer = 0
					Dim notaDFilNoti$ = valBrancos
					' -1 means no grade was found, as distinct from 0 (negative) and 1 (positive).
					Dim valPositiva As Integer = -1

					'===============================================================================
					' Keys para aceder aos dados das TableQueries em MEMORIA
					' usando o método da HashTable (Dictionary)
					'===============================================================================
					Dim key$ = pkMat & "#" & d.FK_OfertaCurricular
					' - SITUAÇÕES DE MATRICULA LINHA
					If lSituacoesLinhaMatricula.ContainsKey(key) Then indTipoSitMatDisc = lSituacoesLinhaMatricula(key)(0)

					'===============================================================================
					' NF (Não Frequenta)
					'===============================================================================
					If indTipoSitMatDisc = 5 Then
						' Regra de Negócio  NÃO VAI PARA A PAUTA COM FALTAS TOTAIS
						notaD = "NF"
						' Situation number 5 is recorded here, so a later enrollment with
						' situation 5 will not add its own legend entry.
						lAveramentoTT.Add(5)
						' Order 999 places this legend after all grade legends.
						hashNotaLegenda("NF » Não Frequenta") = 999
					Else

						'===============================================================================
						' FALTAS
						'===============================================================================
						Dim q = "Fk_Matricula = " & pkMat &
								" AND Fk_Disciplina = " & d.PK_Disciplina &
								" AND Fk_GrupoOpcaoDisciplinar = " & d.FK_GrupoOpcaoDisciplinar
						Dim listaLinhasFaltas As DataRow() = sFaltas.Select(q)
						For Each sF As DataRow In listaLinhasFaltas
							Dim valor As Integer = sF.Try("Faltas", 0)
							'------------------------------------
							' Soma Faltas Injustificadas
							' - Tipo de Falta Injustificada
							' - Tipo de Falta Disciplinar
							'------------------------------------
							Select Case sF.Try("Fk_TipoFalta", 0)
								Case 1
									numFT += valor
									numFI += valor
								Case 3
									numFT += valor 'A partir de Set de 2020 a falta indisciplinar trancada deve comtar para falta Total a normalmente. Antes não contava.
									numFI += valor
								Case 4
									numFT += valor
							End Select
						Next

						'==============================================================================
						' NOTA / Alinea
						'==============================================================================
						If lPeriodos.Contains(periodo) Then
							' The same filter q is reused on the grade table, so sNotas must also
							' carry Fk_Matricula, Fk_Disciplina and Fk_GrupoOpcaoDisciplinar.
							Dim listaLinhasNotas As DataRow() = sNotas.Select(q)

							' When several rows match, the last row with a grade wins. An alinea
							' read before a grade is overwritten by that grade in NV.
							For Each sN As DataRow In listaLinhasNotas
								Dim notaDtq As String = sN.Try("ValorNota")
								Dim alDetq As Integer = sN.Try("Fk_Alinea", 0)

								' VB compares Nothing as equal to "", so a null ValorNota counts
								' as no grade.
								If notaDtq <> "" Then
									Dim valor As String = sN.Try(Of String)("ValorNota", "")
									Dim descricao As String = sN.Try(Of String)("DescricaoNota", "")
									notaD = valor
									valPositiva = If(sN.Try(Of Boolean)("NotaPositiva", False), 1, 0)
									' Numeric grades need no legend. Text grades add a legend
									' entry sorted by OrdemNota, and a repeated value and
									' description keeps the last order read.
									If Not IsNumeric(valor) Then
										hashNotaLegenda(valor & " » " & descricao) = sN.Try("OrdemNota", 0)
									End If
								End If

								If alDetq > 0 Then
									Dim valorAlnea As String = sN.Try("ValorAlinea")
									Dim descricaoAlinea As String = sN.Try("DescricaoAlinea")
									' With notasEAlineas the alinea goes into the AL column.
									' Otherwise it only replaces NV when the row has no grade.
									If notasEAlineas Then
										notaDFilNoti = valorAlnea
										lNotasAFiltrar.Add(valorAlnea & " » " & descricaoAlinea)
									Else
										If notaDtq = "" Then
											'Se não existe nota na disciplina então mostra a alinea
											notaD = valorAlnea
											lNotasAFiltrar.Add(valorAlnea & " » " & descricaoAlinea)
										End If
									End If
								End If
							Next
						End If
					End If

					' Students not subject to evaluation keep their absence counts but show no
					' grade.
					If aLineaAverbAdmit <> "" Then
						notaD = valBrancos
					End If
					linha.Add(numFI)
					linha.Add(numFT)
					linha.Add(notaD)
					linha.Add(valPositiva)
					linha.Add(notaDFilNoti)
				Next

				Dim sitLinha As String = ""
				Dim situacao = hashSituacao(PkSituacao)

				' Situations 1 and 6 never produce text here. Situation 4 is handled below. Any
				' other situation is shown only with a real date no later than the end of the
				' term.
				If Not (PkSituacao).IsIn(1, 4, 6) Then
					If UListar.EData(valData) AndAlso valData <= dataTermo Then
						sitLinha = situacao.Abreviatura & " - " & valData.To_ddmmyyyy_ZeroPadded
					End If
				Else
					If PkSituacao = 4 Then 'Sit = Evadido
						Dim sitLinha1 = situacao.Abreviatura & " - " & valData.To_ddmmyyyy_ZeroPadded
						Select Case periodo
							Case 1, 2
								' In periods 1 and 2 an evaded student is shown only before the
								' end of the evaluation period. In period 3 the student is always
								' shown, and in other periods never.
								If valData < maxDataSituacaoEF Then 'menor que o fim do periodo de avaliação EFA
									sitLinha = sitLinha1
								End If
							Case 3
								sitLinha = sitLinha1
						End Select

						If sitLinha <> "" Then
							If configuracao.VerificaRF Then
								Dim iserv As New GLOBAL_.UtilService
								Dim idade As Integer = iserv.CalculaIdade(aluno1.Nascimento, valData)
								' Age is taken at the situation date. Under 18, the evaded text is
								' replaced by RF when the school configuration asks for it.
								If idade < 18 Then
									sitLinha = "RF - " & valData.To_ddmmyyyy_ZeroPadded
									hashNotaLegenda("RF - Retido por Faltas") = 999
								End If
							End If
						End If
					End If
				End If

				' For an evaded student in period 3, the limit is the situation date itself, so
				' the legend check below always passes when that date is set. Periods other than 1
				' to 3 keep dataTermo.
				Dim fimPeriodoAvaliacao As Date = dataTermo
				If PkSituacao = 4 Then 'Sit = Evadido
					Select Case periodo
						Case 1, 2
							fimPeriodoAvaliacao = maxDataSituacaoEF
						Case 3
							fimPeriodoAvaliacao = valData
					End Select
				End If

				'Se a data_situacao é > data fim de semestre/fim de periodo escolar então 
				'avalia-se como matriculado no ciclo 
				If Not UListar.GetSituacoesMatriculado().Contains(PkSituacao) AndAlso UListar.EData(valData) AndAlso valData <= fimPeriodoAvaliacao Then
					'Poe no averbamento 
					If Not lAveramentoTT.Contains(PkSituacao) Then
						' Each situation adds its legend once per table, sorted last with order
						' 999.
						lAveramentoTT.Add(PkSituacao)
						hashNotaLegenda(situacao.Abreviatura & " » " & situacao.Descricao) = 999
					End If
				End If

				'=================================================================================
				' RETENÇÃO por FALTAS (Para o Ensino Básico)
				'=================================================================================
				' Determina Aluno RF....
				' NÃO Colocar "AND sitLinha = " AS CHAVETAS !!!!!
				If Trim(sitLinha) = "" AndAlso (periodo = 3 OrElse sMListar.CheckAlunoPIEF(pkMat)) Then
					' Only reached when no situation text was set, and only in period 3 or for
					' PIEF students. A stored averbamento alinea takes precedence over the mention
					' lookup.
					If pkAlin <> 0 Then
						Dim alinea As New DALENSINOBASICO.TabelaAvaliacaoAlinea(pkAlin)
						sitLinha = alinea.Valor
						lNotasAFiltrar.Add(alinea.Valor & " » " & alinea.Descricao)
					Else
						sitLinha = sMListar.ListarMencaoByIdMatricula(pkMat, pkTurma) 'sE não houve menção (RF) então foi recurso, PAP ou ...  mostra a situação do periodo cfme estabelece a tabela na BD
					End If
				End If

				' A reason for not being evaluated overrides any situation, RF or alinea text.
				If aLineaAverbAdmit <> "" Then
					sitLinha = aLineaAverbAdmit
				End If

				'===============================================
				' Coluna do Num Processo
				' Coluna Alineas
				' Coluna Legendas de Notas
				'===============================================
				linha.Add(sitLinha)
				linha.Add(aluno1.NumeroProcesso)
				' Filled after the loop with the same text for every row.
				linha.Add("")   'Alineas - Aluno
				linha.Add("")   'Legendas de Notas
				linha.Add(aluno1.Nome)
				' The order of linha must match the column order built above: Num_Matricula, Nome,
				' then FI, FT, NV, Positiva, AL for each subject, then Averbamentos, Num_Processo,
				' Alineas, LegendaNotas, NomeCompleto. The situation text sitLinha lands in
				' Averbamentos.
				dtRetorno.Rows.Add(linha.ToArray)
			Next
			dtRetorno.AcceptChanges()

			'=============================================================================
			' Ordena os Elementos do Averbamento
			'=============================================================================
			Dim lAveramentoOrdMTT As List(Of String) = (From x In hashNotaLegenda Order By x.Value Select x.Key).ToList
			' Legends are ordered by ascending value, so text grades follow OrdemNota and
			' situation legends come last.
			dtRetorno = uService.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(dtRetorno, "Averbamentos", pkTurma, lAveramentoOrdMTT)

			' Distinct keeps the first occurrence of each entry and its position.
			Dim sAlineas$ = String.Join("; ", lNotasAFiltrar.Distinct)
			Dim sAverbamento = String.Join("; ", lAveramentoOrdMTT.Distinct)

			For Each row As DataRow In dtRetorno.Rows
				row("Alineas") = sAlineas
				row("LegendaNotas") = sAverbamento
				Dim numDisciplinas1 = lDisciplinas.Count
				For i = 1 To numDisciplinas1
					' This pass must run once per table: it turns zero counts into valBrancos, and
					' CInt cannot read "--" or "" on a second pass.
					If CInt(row("FI" & i)) = 0 Then row("FI" & i) = valBrancos
					If CInt(row("FT" & i)) = 0 Then row("FT" & i) = valBrancos
				Next
				row.AcceptChanges()
			Next

			Dim sOrList As String = "NomeCompleto"
			' Without alphabetical order, the sheet is sorted by process number or by class
			' number.
			If Not ordenarAlfa Then sOrList = If(ordemProcesso, "Num_Processo", "Num_Matricula")
			' This clears only the per-row situation text. The legends already collected stay in
			' LegendaNotas.
			If Not preencherAverbamentos Then
				For Each r As DataRow In dtRetorno.Rows
					r("Averbamentos") = ""
					r.AcceptChanges()
				Next
			End If
			Return GLOBAL_.UtilService.SortDT(Of Integer)(dtRetorno, sOrList, True)
		End Function

	End Class
End Namespace
