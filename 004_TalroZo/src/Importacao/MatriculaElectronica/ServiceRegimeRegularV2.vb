' Imports electronic enrolment records and refreshes existing ones. ImportV2 first decides from
' fkAno whether records only get their identification ensured or also get enrolled in a class. In
' the second case it creates classes per school when needed, ensures identification, enrolment and
' guardian for each record marked Matricular, and finally passes the created classes to
' ApagaTurmasEmExcesso. AtualizaDadosIdentificacaoMaisEncEdu updates records that already have
' keys and sorts them into result lists. Both call PreencheDicionarios before any per-record
' Garante call.
Imports MilaLia.Core.Extensions.Strings
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Dates
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports TalroZo.Importacao.MatriculaElectronica.DTO

Namespace Importacao.MatriculaElectronica
	Public Class ServiceRegimeRegularV2
		Inherits ServiceRegimeRegular

		Public Sub ImportV2(ByRef matriculas As List(Of Matricula), pkEscola As Integer, anoLectivo As Integer, pkAnoLectivo As Integer, fkAno As Integer, updateIdent As Boolean, ip As String, user As String, userId As Integer, alteraAbonoeASE As Boolean)
			Dim bySubSonic = UtilService.BuildBySubSonic(user, ip, 50)

			Dim escolaDic = DaEscolaAgrupamentoParaMatriculasElectronicas(matriculas.[Select](Function(x) x.Aluno_Cod_Escola), bySubSonic, pkAnoLectivo, fkAno)
			Dim fkAnoEbReg = fkAno.IsIn({14, 15, 16})

			Dim fkAnoAdultos = If(fkAno = 999, True, False)
			Dim fkAnoLingua = If(fkAno = 998, True, False)

			' True for fkAno 14, 15, 16, 998 or 999. In that case the loop below only ensures
			' identification, with no class or enrolment.
			Dim diferenciaPorProcesso As Boolean = (fkAnoEbReg OrElse fkAnoAdultos) OrElse fkAnoLingua

			Dim turmasCriadas As New Dictionary(Of Integer, Integer)

			' Classes are created only if some record to enrol has Pk_Turma 0. turmasCriadas maps
			' each agrupamento key from escolaDic to the new class key.
			If Not diferenciaPorProcesso Then
				'igual para todos os 1º, 2º, 3º, 4º anos,
				If matriculas.Any(Function(x) x.Pk_Turma = 0 AndAlso x.Matricular) Then
					'cria turmas sem nome e ordem processo null para todas as turmas
					turmasCriadas = GravaTurma_MatriculaElectronica(escolaDic.Values, pkEscola, anoLectivo, bySubSonic, fkAno, ip)
				End If
			End If

			PreencheDicionarios(matriculas)

			' The configuration is always read for Fk_Escola 1, not for pkEscola.
			Dim configuracoes_Servidor = New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1)
			Dim flagEscola_numeroOrdemPorProcesso = configuracoes_Servidor.NumeroNaPautaProcesso

			For Each m As Matricula In matriculas.Where(Function(x) x.Matricular)
				If diferenciaPorProcesso Then
					GaranteIdentificacao(m, user, ip, pkEscola, updateIdent, userId, False)
				Else
					Dim flagIsNotInTurma = m.Pk_Turma = 0
					Dim flagIsInTurma = Not flagIsNotInTurma

					Dim pk_turma = m.Pk_Turma

					If flagIsNotInTurma Then
						Dim pk_escola_agrup = escolaDic(m.Aluno_Cod_Escola)
						' A record whose agrupamento got no created class is skipped entirely,
						' including its identification.
						If Not turmasCriadas.ContainsKey(pk_escola_agrup) Then
							Continue For
						End If
						pk_turma = turmasCriadas(pk_escola_agrup)
					End If

					GaranteIdentificacao(m, user, ip, pkEscola, updateIdent, userId, True)
					' flagIsInTurma becomes verificaOrdemProcesso, so only records already placed
					' in a class can have their order number recomputed.
					GaranteMatricula(m, pk_turma, fkAno, user, ip, alteraAbonoeASE, flagIsInTurma, flagEscola_numeroOrdemPorProcesso)
					GaranteEncEdc(m, user, ip, updateIdent)
				End If
			Next

			' Runs even when no class was created, in which case it receives an empty collection.
			ApagaTurmasEmExcesso(turmasCriadas.Values, user, ip)
		End Sub

		Public Sub AtualizaMatricula(m As Matricula, user As String, ip As String, alteraAbonoeASE As Boolean)
			' Records without an enrolment key, or whose key finds no stored row, are left
			' untouched and nothing is saved.
			If m.Aluno_PK_Matricula = 0 Then Return

			Dim matriculaDaBase = New InovarDal.DALENSINOBASICO.Matricula(m.Aluno_PK_Matricula)
			If matriculaDaBase.IsNew Then Return

			' == atualizar info TIC da matricula ==
			If m.Aluno_TemComputador.HasValue Then
				matriculaDaBase.TemComputador = m.Aluno_TemComputador.Value
			End If
			If m.Aluno_AcessoInternet.HasValue Then
				matriculaDaBase.TemInternet = m.Aluno_AcessoInternet.Value
			End If

			If alteraAbonoeASE Then
				' == Get abono e ase ==
				If Not String.IsNullOrEmpty(m.EscalaoAbonoFamilia) Then
					Dim abono_ase = GetAbono_E_ASE(m)
					' The stored abono is overwritten only by a positive value, and ASE only by a
					' non-blank one.
					If (abono_ase.Item1 > 0) Then
						matriculaDaBase.EscalaoAbonoFamilia = abono_ase.Item1
					End If
					If (Not String.IsNullOrWhiteSpace(abono_ase.Item2)) Then
						matriculaDaBase.EscalaoAse = abono_ase.Item2
					End If
				End If
			End If

			matriculaDaBase.IDMatriculaMISI = m.Aluno_ID_Matricula_Str

			matriculaDaBase.Save(UtilService.BuildBySubSonic(user, ip, 50))
		End Sub

		Public Function AtualizaDadosIdentificacaoMaisEncEdu(ByRef matriculas As List(Of Matricula), pkEscola As Integer, fkAno As Integer, updateIdent As Boolean, ip As String, user As String, userId As Integer, alteraAbonoeASE As Boolean) As AtualizarDadosResult
			Dim bySubSonic = UtilService.BuildBySubSonic(user, ip, 50)

			PreencheDicionarios(matriculas)

			Dim result As New AtualizarDadosResult

			' Records are classified after the updates. A positive enrolment key goes to
			' Identificacao_Filiacao_EE, otherwise a positive student key to
			' Identificacao_Filiacao, otherwise NaoAtualizados.
			For Each m As Matricula In matriculas
				If m.Aluno_PK_Aluno > 0 Then
					GaranteIdentificacao(m, user, ip, pkEscola, updateIdent, userId, True)
				End If
				If m.Aluno_PK_Matricula > 0 Then
					GaranteEncEdc(m, user, ip, updateIdent)
					AtualizaMatricula(m, user, ip, alteraAbonoeASE)
				End If

				If m.Aluno_PK_Matricula > 0 Then
					result.Identificacao_Filiacao_EE.Add(m)
				ElseIf m.Aluno_PK_Aluno > 0 Then
					result.Identificacao_Filiacao.Add(m)
				Else
					result.NaoAtualizados.Add(m)
				End If
			Next

			Return result
		End Function

		Public Sub GaranteMatricula(ByRef matricula As Matricula, pkTurma As Integer, pkAno As Integer, user As String, ip As String, alteraAbonoeASE As Boolean, verificaOrdemProcesso As Boolean, configOrdemPorProcesso As Boolean)
			' An existing enrolment makes this a no-op, so repeated imports do not enrol twice.
			If matricula.Aluno_PK_Matricula > 0 Then Return

			Dim numeroOrdem = matricula.Aluno_Processo
			' Example: with the server flag off and a class whose highest order is 12, the student
			' gets 13. Otherwise Aluno_Processo is kept.
			If (verificaOrdemProcesso AndAlso Not configOrdemPorProcesso) Then
				'força ordem sem processo
				numeroOrdem = MatriculasNovoLayoutService.GetMaxNumeroOrdemTurma(pkTurma) + 1
			End If

			Dim matS = New MatriculasNovoLayoutService()

			' == Get abono e ase ==
			Dim abono_ase = GetAbono_E_ASE(matricula)

			Dim DTOAlunosTurma = New DTOAlunosTurma(matricula.Aluno_PK_Aluno, 0, "", "", New Date(1900, 1, 1), 0, numeroOrdem, 1,
													"X", "", True, pkAno, "", pkAno, "",
													"", False, To_ddmmyyyy_ZeroPadded(Now), "0",
													matricula.EncEdc_PK, "", matricula.Aluno_NEE, False,
													False, False, 0, New Date(1900, 1, 1), True, matricula.Aluno_TemComputador, matricula.Aluno_AcessoInternet)

			DTOAlunosTurma.IDMatriculaMISI = matricula.Aluno_ID_Matricula_Str

			DTOAlunosTurma.Abono = abono_ase.Item1
			DTOAlunosTurma.Ase = abono_ase.Item2

			DTOAlunosTurma.CEI = matricula.Aluno_CEI
			DTOAlunosTurma.Observ = matricula.Aluno_Observacao

			' The new key is written back into the record, so later calls for it return early at
			' the first check.
			matricula.Aluno_PK_Matricula = matS.GravaMatriculaAlunos(pkTurma, DTOAlunosTurma, False, True, user, ip, alteraAbonoeASE)
		End Sub
	End Class
End Namespace
