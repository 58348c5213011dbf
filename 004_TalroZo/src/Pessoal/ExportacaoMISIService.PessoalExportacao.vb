' Builds the list of staff records for the MISI export by running one SQL query over the Pessoal
' table and mapping each returned row into a DTODadosPessoalMISI. It first loads lookup
' dictionaries from PessoalService, then joins staff to the nationality, district, municipality,
' parish, teaching-qualification and access tables. It keeps only rows that are not deleted and
' have ExportarME set. For each row it picks a single cessation date from several date columns.
' Beneficiary numbers found in the lookups replace the social security, CGA and religious-fund
' numbers read from the row.
Imports InovarDal
Imports InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports SubSonic

Namespace Pessoal

Partial Public Class ExportacaoMISIService

	''' <summary>
	''' Returns one DTO per matching staff row, in query order (Docente descending, then Nome). The
	''' list is empty when no staff match.
	''' </summary>
	Public Function GetPessoalExportacao() As List(Of DTODadosPessoalMISI)

		Dim serv As New PessoalService()
		' The lookups are fetched once, before the loop, and are read per row by IdFuncionario.
		' The caixa-religiosa dictionary is instead keyed by the string "id#descontoId".
		Dim dcSegSocial As Dictionary(Of Integer, DTOPessoalDescontos) = serv.DevDcInformacaoDescontosSegSocialPessoal()
		Dim dcCGA As Dictionary(Of Integer, DTOPessoalDescontos) = serv.DevDcInformacaoDescontosCGAPessoal()
		Dim idDescontoCaixaRel As Integer = serv.DevIdDescontoCaixaReligiosa()
		Dim dcNumCaixaBenef As Dictionary(Of String, String) = serv.DevDcDescontosNumBenef()

		Dim servExport As New ExportacoesService

		' The aliases (Nacionalidade, HabDocencia, NumSS, NumCaixaRel, DescrVinculo) are the
		' column names read back in the loop. The inner joins drop any staff row without a
		' matching nationality, district, municipality or parish. The left joins keep rows lacking
		' a teaching qualification or access record, leaving those aliased columns null.
		Dim queryNac As String = DALVENC.DB.Select(
													New String() {
																				DALVENC.Tables.Pessoal & ".*",
																				(DALVENC.Me_Nacionalidade.SiglaColumn.QualifiedName & " AS Nacionalidade"),
																				DALVENC.Me_Distrito.Columns.CodDist,
																				DALVENC.Me_Concelho.Columns.CodConc,
																				DALVENC.Me_Freguesia.Columns.CodFreg,
																				(DALVENC.Me_HabilitacaoDocencium.CodHabDocenciaColumn.QualifiedName & " AS HabDocencia"),
																				(DALVENC.Pessoal.SegurancaSocialColumn.QualifiedName & " AS NumSS"),
																				(DALVENC.Pessoal.CaixaReligiosaColumn.QualifiedName & " AS NumCaixaRel"),
																				(DALVENC.Me_Acesso.VinculoColumn.QualifiedName & " AS DescrVinculo")
																		}).
																	From(DALVENC.Pessoal.Schema).
																	InnerJoin(DALVENC.Me_Nacionalidade.IdColumn, DALVENC.Pessoal.NacionalidadeColumn).
																	InnerJoin(DALVENC.Me_Distrito.IdColumn, DALVENC.Pessoal.DistritoColumn).
																	InnerJoin(DALVENC.Me_Concelho.IdColumn, DALVENC.Pessoal.ConcelhoColumn).
																	InnerJoin(DALVENC.Me_Freguesia.IdColumn, DALVENC.Pessoal.FreguesiaColumn).
																	LeftOuterJoin(DALVENC.Me_HabilitacaoDocencium.IdColumn, DALVENC.Pessoal.HabilitDocenciaColumn).
																	LeftOuterJoin(DALVENC.Me_Acesso.IdColumn, DALVENC.Pessoal.VinculoColumn).
																	BuildSqlStatement()
		' The filter and ordering are appended as raw text after BuildSqlStatement, so they must
		' follow the FROM/JOIN text exactly. This text is the query's only WHERE clause.
		queryNac = queryNac & " WHERE " & DALVENC.Pessoal.DeletedColumn.QualifiedName & "=0"
		queryNac = queryNac & " AND " & DALVENC.Pessoal.ExportarMEColumn.QualifiedName & "<>0"
		queryNac = queryNac & " ORDER BY " & DALVENC.Pessoal.DocenteColumn.QualifiedName & " DESC ," & DALVENC.Pessoal.NomeColumn.QualifiedName

		' Runs the assembled SQL against the VencimentosP connection with no parameters.
		Dim dt As DataTable = MilaLia.Core.SQL.Q(VencimentosP, queryNac, MilaLia.Core.SQL.EmptyParam)

		Dim lst As New List(Of DTODadosPessoalMISI)

		' 1 Jan 1900 serves as the "no date" value: every date read below falls back to it, and
		' comparisons against it detect a missing date.
		Dim dataMin As Date = New Date(1900, 1, 1)

		For Each rw As DataRow In dt.Rows

			Dim dto As New DTODadosPessoalMISI
			Dim dataStp As New Date(1900, 1, 1)
			Dim dataSai As Date = DataRows.Try(Of DateTime)(rw, "DATASAI", New Date(1900, 1, 1))
			Dim dataAposentacao As Date = DataRows.Try(Of DateTime)(rw, "AposentacaoData", New Date(1900, 1, 1))
			Dim dataLimiteIdade As Date = DataRows.Try(Of DateTime)(rw, "LimiteIdade", New Date(1900, 1, 1))
			Dim dataFalecimento As Date = DataRows.Try(Of DateTime)(rw, "Falecimento", New Date(1900, 1, 1))

			' The first date present wins, in this order: exit, retirement, age limit, death. For
			' example, with no exit date and a retirement date of 2020-03-01, dataStp becomes
			' 2020-03-01. With all four missing, it stays 1 Jan 1900.
			If dataSai <> dataMin Then
				dataStp = dataSai
			ElseIf dataAposentacao <> dataMin Then
				dataStp = dataAposentacao
			ElseIf dataLimiteIdade <> dataMin Then
				dataStp = dataLimiteIdade
			ElseIf dataFalecimento <> dataMin Then
				dataStp = dataFalecimento
			Else
				dataStp = dataMin
			End If

			' Each field is read with the third argument as its fallback value. IdFuncionario is
			' the key used against the lookup dictionaries below.
			dto.IdFuncionario = DataRows.Try(rw, DALVENC.Pessoal.Columns.Pk_Pessoal, 0)
			dto.NumProc = DataRows.Try(rw, DALVENC.Pessoal.Columns.Numproc, 0)
			dto.Nome = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.Nome, "")
			dto.Morada = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.Morada, "")
			dto.DataNas = DataRows.Try(Of DateTime)(rw, DALVENC.Pessoal.Columns.Data_Nas, New Date(1900, 1, 1))
			dto.NacionalidadeSigla = DataRows.Try(Of String)(rw, "Nacionalidade", "")
			' Sexo and Docente are trimmed, so fixed-width padding from the column does not reach
			' the DTO.
			dto.Sexo = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.Sexo, "").Trim()
			dto.CF = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.Cf, "0")
			dto.GR = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.Gr, "0")
			dto.Docente = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.Docente, "N").Trim
			dto.CodDist = DataRows.Try(Of String)(rw, "CodDist", "")
			dto.CodConc = DataRows.Try(Of String)(rw, "CodConc", "")
			dto.CodFreg = DataRows.Try(Of String)(rw, "CodFreg", "")
			dto.DataConcProf = DataRows.Try(Of DateTime)(rw, DALVENC.Pessoal.Columns.DataConcProf, New Date(1900, 1, 1))
			dto.Vinculo = DataRows.Try(rw, DALVENC.Pessoal.Columns.Vinculo, 0)
			dto.Telef = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.Telef, "")
			dto.Email = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.Email, "")
			dto.HorasLectivas = DataRows.Try(rw, DALVENC.Pessoal.Columns.HorasLectivas, 0)
			dto.HorasNLectivas = DataRows.Try(rw, DALVENC.Pessoal.Columns.HorasNLectivas, 0)
			dto.ESCALAO = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.Escalao, "")
			dto.InicioVinculo = DataRows.Try(Of DateTime)(rw, DALVENC.Pessoal.Columns.InicioVinculo, New Date(1900, 1, 1))
			dto.TermoVinculo = DataRows.Try(Of DateTime)(rw, DALVENC.Pessoal.Columns.TermoVinculo, New Date(1900, 1, 1))
			dto.TipoIdentificacao = DataRows.Try(rw, DALVENC.Pessoal.Columns.TipoIdentificacao, 0)
			dto.DescrIdentificacao = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.DescrIdentificacao, "")
			dto.CaixaReligiosa = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.CaixaReligiosa, "")
			' HabDocencia comes from the left-joined qualification table, so staff without one
			' fall back to 0.
			dto.CodHabDocencia = DataRows.Try(rw, "HabDocencia", 0)
			dto.NumCGA = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.Numero_Cga, "0")
			dto.TipoAcumulacao = DataRows.Try(rw, DALVENC.Pessoal.Columns.TipoAcumulacao, 0)
			' NumSS and NumCaixaRel start from the row's own columns, via the aliases, and may be
			' overwritten by the lookups below.
			dto.NumSS = DataRows.Try(Of String)(rw, "NumSS", "0")
			dto.NumCaixaRel = DataRows.Try(Of String)(rw, "NumCaixaRel", "0")
			dto.ExportarMEVencimento = DataRows.Try(Of Boolean)(rw, DALVENC.Pessoal.Columns.ExportarMEVencimento, False)
			dto.SubstituicaoTemporaria = DataRows.Try(Of Boolean)(rw, DALVENC.Pessoal.Columns.SubstituicaoTemporaria, False)
			dto.Situacao = DataRows.Try(rw, DALVENC.Pessoal.Columns.Situacao, 0)
			dto.DescricaoSituacao = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.DescricaoSituacao, "")
			dto.DataCessouFuncoes = dataStp
			dto.AfectoCantina = DataRows.Try(Of Boolean)(rw, DALVENC.Pessoal.Columns.AfectoCantina, False)

			' A Seguranca Social discount entry for this employee overrides the row's NumSS with
			' its beneficiary number.
			If (dcSegSocial.ContainsKey(dto.IdFuncionario)) Then
				dto.NumSS = dcSegSocial(dto.IdFuncionario).NumBeneficiario
			End If

			' The same override applies to NumCGA when a CGA discount entry exists.
			If (dcCGA.ContainsKey(dto.IdFuncionario)) Then
				dto.NumCGA = dcCGA(dto.IdFuncionario).NumBeneficiario
			End If

			' The key joins employee id and discount id with "#". For example, id 57 with discount
			' id 3 gives "57#3", which must match the format of the dictionary's keys.
			Dim key As String = CStr(dto.IdFuncionario) & "#" & CStr(idDescontoCaixaRel)
			If dcNumCaixaBenef.ContainsKey(key) Then
				dto.NumCaixaRel = dcNumCaixaBenef.Item(key)
			End If

			' These underscore-prefixed fields hold the dance/music group codes and the per-cycle
			' CL hours (pre-school, 1st–3rd cycle, secondary), each defaulting to empty or 0.
			dto._CodGrupoDanca = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.CodMEGrupoDocenciaDanca, "")
			dto._CodGrupoMusica = DataRows.Try(Of String)(rw, DALVENC.Pessoal.Columns.CodMEGrupoDocenciaMusica, "")
			dto._CLHorasPre = DataRows.Try(Of Integer)(rw, DALVENC.Pessoal.Columns.CLPre, 0)
			dto._CLHoras1C = DataRows.Try(Of Integer)(rw, DALVENC.Pessoal.Columns.CL1Ciclo, 0)
			dto._CLHoras2C = DataRows.Try(Of Integer)(rw, DALVENC.Pessoal.Columns.CL2Ciclo, 0)
			dto._CLHoras3C = DataRows.Try(Of Integer)(rw, DALVENC.Pessoal.Columns.CL3Ciclo, 0)
			dto._CLHorasSec = DataRows.Try(Of Integer)(rw, DALVENC.Pessoal.Columns.CLSec, 0)
			dto._DescricaoVinculo = DataRows.Try(Of String)(rw, "DescrVinculo", "")
			' ExportarME is also the WHERE filter, so returned rows have it nonzero.
			dto.ExportarFuncionario = DataRows.Try(Of Boolean)(rw, DALVENC.Pessoal.Columns.ExportarME, False)


			lst.Add(dto)

		Next

		' Rows were added in query order, so the caller receives the same Docente/Nome ordering.
		Return lst

	End Function

End Class

End Namespace
