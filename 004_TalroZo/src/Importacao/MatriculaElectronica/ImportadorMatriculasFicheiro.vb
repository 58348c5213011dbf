' Reads an enrolment XML export and turns each placed candidature of the selected school year into
' a Matricula DTO, collecting warnings and the school codes the system does not know. Ler drives
' the flow: it checks the root, finds the candidature elements through ResolverListaCandidaturas,
' removes repeated IdMatricula values, picks the placed school, filters by the year from
' ClassificarModalidadeEAno and maps through MapearParaDTO. Structural problems and unclassifiable
' years throw InvalidOperationException and stop the whole import. Photos are handled separately:
' the caller passes the resulting list to AplicarFotos afterwards, matched by the enrolment id
' string.
Imports System.IO
Imports System.Xml
Imports Faturacao.DTO
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.EnsinoBasico
Imports TalroZo.Importacao.MatriculaElectronica.DTO
Imports TalroZo.Importacao.MatriculaElectronica.MatriculasBaseBase

Namespace Importacao.MatriculaElectronica
	Public NotInheritable Class ImportadorMatriculasFicheiro
		''' <summary>
		''' Accepted element names inside the Matricula wrapper; ResolverListaCandidaturas accepts
		''' only a single distinct name from these lists, so new names go here.
		''' </summary>
		Private Shared ReadOnly NomesConhecidosRegular As String() = New String() {"Matricula_V2"}
		Private Shared ReadOnly NomesConhecidosTransferencia As String() = New String() {"MatriculaT_V2", "MatriculaT", "Matricula_V2T", "MatriculaTransferencia"}
		Private Shared ReadOnly NomesConhecidosEAE As String() = New String() {"MatriculaArtistico", "Matricula_V2_EAE"}
		Private Shared ReadOnly RaizesConhecidas As String() = New String() {"ListaMatriculas_V2", "ListaMatriculas"}

		''' <summary>
		''' Outcome of one Ler call; Matriculas holds only candidatures that passed the duplicate,
		''' placement and year filters.
		''' </summary>
		Public NotInheritable Class ResultadoImportacao2026
			Public Property Matriculas As List(Of Matricula) = New List(Of Matricula)()
			''' <summary>
			''' Copied from the file's TotalMatriculas element and never checked against the
			''' candidatures actually read, so it can differ from Matriculas.Count.
			''' </summary>
			Public Property TotalNoFicheiro As Integer
			''' <summary>
			''' Only candidatures skipped for having no placed school produce a warning here; year
			''' mismatches and blank or repeated ids are dropped silently.
			''' </summary>
			Public Property Avisos As List(Of String) = New List(Of String)()
			Public Property HasEscolasNaoEncontradas As Boolean
			Public Property MsgEscolasNaoEncontradas As String
		End Class

		Public Shared Function Ler(streamSemFotos As Stream, fkAnoSelecionado As Integer) As ResultadoImportacao2026
			Dim resultado As New ResultadoImportacao2026()

			Dim ficheiroXml As New XmlDocument()
			' With no resolver, the loader does not fetch DTDs or external entities referenced by
			' the document.
			ficheiroXml.XmlResolver = Nothing
			ficheiroXml.Load(streamSemFotos)
			Dim raiz As XmlElement = ficheiroXml.DocumentElement

			ValidarRaizConhecida(raiz)

			' A missing TotalMatriculas element falls back to the text "0".
			resultado.TotalNoFicheiro = CInteger(TryGetInnerText(raiz("TotalMatriculas"), "0"))

			' Todas as matrículas ao mesmo nível: dentro de <Matricula> vivem diretamente os
			' elementos (Aluno, AnoAnterior, EncarregadoEducacao, InformacaoAdicional, Escola).
			' A classificação regular / transferência / EAE é feita pela modalidade / ano da Escola.
			' O nome do wrapper das candidaturas (<Matricula_V2> vs <MatriculaT_V2>) pode vir como
			' variante de cada versão do sistema externo — a resolução é feita na função
			' ResolverListaCandidaturas.
			Dim wrapperMatriculas As XmlElement = raiz("Matricula")
			If wrapperMatriculas Is Nothing Then
				Throw New InvalidOperationException("Ficheiro sem elemento <Matricula>. Estrutura não reconhecida.")
			End If
			Dim candidaturas As List(Of XmlElement) = ResolverListaCandidaturas(wrapperMatriculas)

			' Dedupe por IdMatricula — defensivo contra XML com candidaturas duplicadas.
			Dim idsVistos As New List(Of String)()
			' The id is recorded before the Aluno and school checks, so the first occurrence wins
			' even if it is later skipped; a repeat with a placed school is still ignored.
			For Each n As XmlElement In candidaturas
				Dim idMatriculaLeitura As String = TryGetInnerText(n("IdMatricula"), "")
				If String.IsNullOrWhiteSpace(idMatriculaLeitura) Then Continue For
				If idsVistos.Contains(idMatriculaLeitura) Then Continue For
				idsVistos.Add(idMatriculaLeitura)

				Dim alunoElmtV2 As XmlElement = n("Aluno")
				If alunoElmtV2 Is Nothing Then Continue For
				Dim nomeV2 As String = $"{TryGetInnerText(alunoElmtV2("NomeProprio"), "").Trim()} {TryGetInnerText(alunoElmtV2("Apelido"), "").Trim()}".Trim()

				Dim escolasAnuaisV2 = n.SelectNodes("Escola").Cast(Of XmlElement).ToList()

				' Considera-se que apenas uma das escolas vem preenchida;
				' continua a ser necessário encontrar aquela que está colocada. Caso não exista, ignoramos a candidatura.
				Dim escolaV2 As XmlElement = escolasAnuaisV2.FirstOrDefault(Function(e) StringToBool(TryGetInnerText(e("Colocado"), "")))
				If escolaV2 Is Nothing Then
					resultado.Avisos.Add($"{nomeV2} ({idMatriculaLeitura}): sem escola colocada, candidatura ignorada.")
					Continue For
				End If

				Dim modeloEAno = ClassificarModalidadeEAno(n, escolaV2, nomeV2, idMatriculaLeitura)
				' The second tuple item is the internal year, not the portal year: a portal year
				' "5" becomes 9, so it is kept only when fkAnoSelecionado is 9. Value 1 is special
				' because pre-school arrivals are classified as 2.
				If fkAnoSelecionado = 1 Then
					' No 1.º ano (fkAnoSelecionado = 1) são considerados também os alunos que vêm do pré-escolar.
					If Not modeloEAno.Item2.IsIn(1, 2) Then Continue For
				Else
					If modeloEAno.Item2 <> fkAnoSelecionado Then Continue For
				End If

				resultado.Matriculas.Add(MapearParaDTO(n, alunoElmtV2, escolaV2, idMatriculaLeitura, nomeV2))
			Next

			' Escolas que vêm dentro dos DTOs — assim sabemos quais o sistema não encontrou
			' pelo código. Apenas sinalizamos o utilizador, não bloqueamos a importação. Cada
			' código aparece uma única vez, independentemente de quantas candidaturas o referenciem.
			Dim codEscolasSistema As List(Of String) = New EscolasAgrupamentoCollection().Load().Select(Function(x) x.CodigoEscola).Distinct().ToList()
			Dim codEscolasFicheiro As List(Of String) = resultado.Matriculas.Select(Function(x) x.CodEscola).Distinct().ToList()
			Dim escolasNaoEncontradas As List(Of String) = codEscolasFicheiro.Where(Function(c) Not codEscolasSistema.Contains(c)).ToList()
			resultado.HasEscolasNaoEncontradas = escolasNaoEncontradas.Any()
			If resultado.HasEscolasNaoEncontradas Then
				resultado.MsgEscolasNaoEncontradas = $"Os seguintes códigos de escola não foram identificados: {String.Join(", ", escolasNaoEncontradas)}."
			End If

			Return resultado
		End Function

		''' <summary>
		''' Each DTO is looked up by Aluno_ID_Matricula_Str; DTOs without an entry keep no photo. A
		''' failed result with a blank message falls into the Else branch and its ResultObject is
		''' still assigned. errosFoto must be non-null whenever a failure with a message can occur.
		''' </summary>
		Public Shared Sub AplicarFotos(matriculas As List(Of Matricula), fotos As Dictionary(Of String, ValidationResult(Of Byte())), errosFoto As List(Of String))
			If fotos Is Nothing Then Return

			For Each m As Matricula In matriculas
				If Not fotos.ContainsKey(m.Aluno_ID_Matricula_Str) Then Continue For

				Dim fotoResult = fotos(m.Aluno_ID_Matricula_Str)
				If fotoResult.IsValid = False AndAlso Not String.IsNullOrWhiteSpace(fotoResult.Message) Then
					errosFoto.Add($"{m.Aluno_NomeProprio} - {fotoResult.Message}")
				Else
					m.Aluno_FotoByte = fotoResult.ResultObject
				End If
			Next
		End Sub

		Private Shared Sub ValidarRaizConhecida(raiz As XmlElement)
			' A null root (empty document) and an unknown root name both abort with the same
			' message.
			If raiz Is Nothing OrElse Not RaizesConhecidas.Contains(raiz.Name) Then
				Throw New InvalidOperationException($"Estrutura do ficheiro XML não reconhecida (raiz '{If(raiz Is Nothing, "(vazia)", raiz.Name)}', esperava '{String.Join("' ou '", RaizesConhecidas)}'). Importação interrompida.")
			End If
		End Sub

		''' <summary>
		''' Resolve o wrapper de candidaturas lidando com o nome do elemento filho na versão
		''' atual do ficheiro externo. Hoje podem ser <c>Matricula_V2</c> (regulares e
		''' transferências), mas o sistema pode evoluir e passar a enviar <c>MatriculaT_V2</c>
		''' ou <c>Matricula_V2_EAE</c>. Quando passarem a ser elementos separados, apenas precisamos
		''' de atualizar os NomesConhecidos* no topo. Qualquer outra composição lança erro explícito.
		''' </summary>
		Private Shared Function ResolverListaCandidaturas(wrapper As XmlElement) As List(Of XmlElement)
			' Names are deduplicated, so many Matricula_V2 children count as one name; text nodes
			' and comments are ignored.
			Dim filhos = wrapper.ChildNodes.OfType(Of XmlElement)().Select(Function(x) x.Name).Distinct().ToList()

			' Se não houver filhos, assumimos Matricula_V2 vazio.
			If filhos.Count = 0 Then Return New List(Of XmlElement)()

			' Sem Transferencias/EAE, aceita o nome original ("Matricula_V2").
			If filhos.Count = 1 AndAlso NomesConhecidosRegular.Contains(filhos(0)) Then
				Dim nomeListaRegularOuT As String = filhos(0)
				' SelectNodes with a bare name returns the direct child elements of that name, in
				' document order.
				Return wrapper.SelectNodes(nomeListaRegularOuT).Cast(Of XmlElement)().ToList()
			End If

			' Aceita alguns nomes conhecidos, diretamente.
			Dim nomeConhecido As String = filhos.FirstOrDefault(Function(f) NomesConhecidosTransferencia.Contains(f) OrElse NomesConhecidosEAE.Contains(f))
			' Because the name was taken from an existing child, this selection normally finds
			' elements; a wrapper mixing two names (for example a regular and a transfer name)
			' skips both branches and throws.
			If filhos.Count = 1 AndAlso nomeConhecido IsNot Nothing Then
				Dim dosConhecidos = wrapper.SelectNodes(nomeConhecido).Cast(Of XmlElement)().ToList()
				If dosConhecidos.Any() Then Return dosConhecidos
			End If

			Throw New InvalidOperationException($"Estrutura do ficheiro XML não reconhecida: elemento(s) inesperado(s) dentro de <Matricula>: [{String.Join(", ", filhos)}]. Isto pode indicar um novo formato. A importação foi interrompida.")
		End Function

		''' <summary>
		''' Returns the import modality plus an internal year value. Order matters: the modality
		''' text is checked before the year, so a professional course with a numeric year still
		''' returns 17.
		''' </summary>
		Private Shared Function ClassificarModalidadeEAno(n As XmlElement, escola As XmlElement, nomeAluno As String, idMatricula As String) As Tuple(Of ModalidadeImportacao, Integer)
			Dim modalidadePortal = TryGetInnerText(escola("ModalidadeEnsino"), "").Trim().ToLower()
			Dim anoPortal = TryGetInnerText(escola("AnoEscolaridade"), "").Trim()

			If modalidadePortal = "cursos profissionais" Then Return Tuple.Create(ModalidadeImportacao.Profissional, 17)
			If modalidadePortal = "programa integrado de educação e formação" Then Return Tuple.Create(ModalidadeImportacao.PIEF, 998)
			' Any year text starting with T, in any case, is classified as CEF with 999 before
			' numeric parsing is tried.
			If anoPortal.ToUpper.StartsWith("T") Then Return Tuple.Create(ModalidadeImportacao.CEF, 999)

			' An empty year or PRESC is resolved from the previous level: "pré-escolar" gives 2,
			' anything else, including a missing AnoAnterior, gives 1.
			If String.IsNullOrWhiteSpace(anoPortal) OrElse anoPortal.ToUpper = "PRESC" Then
				Dim nivelEnsino = TryGetInnerText(n("AnoAnterior")?("NivelEnsino"), "").ToLower()
				Dim anoEscolar = If(nivelEnsino = "pré-escolar", 2, 1)
				Return Tuple.Create(ModalidadeImportacao.Regular, anoEscolar)
			End If

			Dim anoNumerico As Integer = 0
			' Years 1 to 12 are shifted by 4, so "1" gives 5 and "12" gives 16; "0", "13" or text
			' fall through to the exception, which aborts the whole Ler call.
			If Int32.TryParse(anoPortal, anoNumerico) AndAlso anoNumerico >= 1 AndAlso anoNumerico <= 12 Then
				Return Tuple.Create(ModalidadeImportacao.Regular, anoNumerico + 4)
			End If

			Throw New InvalidOperationException($"Não foi possível determinar o ano de escolaridade ('{anoPortal}') para o aluno '{nomeAluno}' (IdMatricula {idMatricula}).")
		End Function

		Private Shared Function MapearParaDTO(n As XmlElement, alunoElmt As XmlElement, escola As XmlElement, idMatricula As String, nome As String) As Matricula
			' The document-type dictionary is fetched once per candidature and shared by the
			' student and guardian lookups below.
			Dim dicTiposDoc = DaTipoDoc()

			Dim dto As New Matricula()
			dto.Aluno_ID_Matricula_Str = idMatricula
			dto.Aluno_NomeProprio = nome

			dto.Aluno_Sexo = TryGetInnerText(alunoElmt("Sexo"), "")
			dto.Aluno_DataNascimento = TryGetInnerText(alunoElmt("DataNascimento"), "")
			dto.Aluno_NaturalidadePaisSigla = TryGetInnerText(alunoElmt("Naturalidade"), "").Trim()
			dto.Aluno_NacionalidadeSigla = TryGetInnerText(alunoElmt("Nacionalidade"), "").Trim()
			dto.Aluno_CP3 = TrataCP3(TryGetInnerText(alunoElmt("Cp3"), ""))
			dto.Aluno_CP4 = TrataCP4(TryGetInnerText(alunoElmt("Cp4"), ""))
			dto.Aluno_CPLocalidade = TryGetInnerText(alunoElmt("LocalPostal"), "")
			dto.Aluno_CodConcelho = TryGetInnerText(alunoElmt("ConcelhoMorada"), "")
			dto.Aluno_Residencia = TrataMorada(alunoElmt)
			dto.Aluno_Doc = TryGetInnerText(alunoElmt("NumDoc"), "")
			' A missing or non-numeric NIF is read with a fallback of 0.
			dto.Aluno_NIF = CInteger(TryGetInnerText(alunoElmt("NumNif"), "0"), 0)
			dto.Aluno_NumBeneficiario = TrataTexto(TryGetInnerText(alunoElmt("NumSns"), ""), 20)

			Dim niss = TryGetInnerText(alunoElmt("NumNiss"), "")
			' Subsidy type defaults to 1 and becomes 2 only when a NISS is present, which also
			' fills NumSubsidio.
			dto.Aluno_IDTipoSubsidio = 1
			If Not String.IsNullOrWhiteSpace(niss) Then
				dto.Aluno_NumSubsidio = niss
				dto.Aluno_IDTipoSubsidio = 2
			End If

			Dim tipoDocResult = GetTipoDoc(dto.Aluno_Doc, TryGetInnerText(alunoElmt("TipoDoc"), "0"), dicTiposDoc)
			If tipoDocResult.HasValue Then dto.Aluno_ID_Doc = tipoDocResult.Value
			dto.Aluno_ValidadeDoc = TryGetInnerText(alunoElmt("DataValidadeDoc"), "")

			dto.Aluno_Email = TryGetInnerText(alunoElmt("Email"), "")
			' The student mobile field is taken from the emergency contact, with spaces removed.
			dto.Aluno_Telm = TryGetInnerText(alunoElmt("ContactoEmergencia"), "").Replace(" ", "")
			dto.Aluno_Telf = TryGetInnerText(alunoElmt("Telefone"), "").Replace(" ", "")

			dto.Aluno_CEI = StringToBool(TryGetInnerText(alunoElmt("Pei"), ""))

			Dim anoAnterior = n("AnoAnterior")
			If anoAnterior IsNot Nothing Then
				dto.Aluno_Observacao = TryGetInnerText(anoAnterior("MotivoTransferencia"), "")
			End If

			Dim encEduElmt As XmlElement = n("EncarregadoEducacao")
			If encEduElmt IsNot Nothing Then
				' The relationship is read from the student element, not the guardian one, and
				' must be set before the sex lookup, which receives it together with the student's
				' sex.
				dto.EncEdc_Parentesco = GetParentescoPortal(TryGetInnerText(alunoElmt("TipoRelacaoEE"), ""))

				dto.EncEdc_NomeProprio = $"{TryGetInnerText(encEduElmt("NomeProprio"), "")} {TryGetInnerText(encEduElmt("Apelido"), "")}".Trim()
				dto.EncEdc_Sexo = TryGetSexoEE(TryGetInnerText(encEduElmt("Sexo"), ""), dto.EncEdc_Parentesco, dto.Aluno_Sexo)
				dto.EncEdc_DataNascimento = TryGetInnerText(encEduElmt("DataNascimento"), "")
				dto.EncEdc_NaturalidadePaisSigla = TryGetInnerText(encEduElmt("Naturalidade"), "")
				dto.EncEdc_NacionalidadeSigla = TryGetInnerText(encEduElmt("Nacionalidade"), "")
				dto.EncEdc_CP3 = TrataCP3(TryGetInnerText(encEduElmt("Cp3Residencia"), ""))
				dto.EncEdc_CP4 = TrataCP4(TryGetInnerText(encEduElmt("Cp4Residencia"), ""))
				dto.EncEdc_CPLocalidade = TryGetInnerText(encEduElmt("LocalPostalResidencia"), "")

				dto.EncEdc_CodDistrito = TryGetInnerText(encEduElmt("DistritoMorada"), "")
				dto.EncEdc_CodConcelho = TryGetInnerText(encEduElmt("ConcelhoMorada"), "")

				' O portal pode vir com MoradaResidencia vazio.
				dto.EncEdc_Residencia = TryGetInnerText(encEduElmt("MoradaResidencia"), "")
				' Falls back to the postal locality, so CPLocalidade has to be assigned before
				' this check.
				If String.IsNullOrWhiteSpace(dto.EncEdc_Residencia) Then
					dto.EncEdc_Residencia = dto.EncEdc_CPLocalidade
				End If

				dto.EncEdc_Doc = TryGetInnerText(encEduElmt("NumDoc"), "")
				Dim tipoDocEEResult = GetTipoDoc(dto.EncEdc_Doc, TryGetInnerText(encEduElmt("TipoDoc"), "0"), dicTiposDoc)
				If tipoDocEEResult.HasValue Then dto.EncEdc_ID_Doc = tipoDocEEResult.Value
				dto.EncEdc_NIF = TryGetInnerText(encEduElmt("NumNif"), "")
				dto.EncEdc_Niss = TryGetInnerText(encEduElmt("NumNiss"), "")
				dto.EncEdc_Email = TryGetInnerText(encEduElmt("Email"), "")

				' O número vem num único elemento <Telefonico>: se começa por 9 é telemóvel,
				' caso contrário é telefone fixo.
				Dim telefonicoElmt As XmlElement = encEduElmt("Telefonico")
				Dim telefonicoValue As String = TryGetInnerText(telefonicoElmt, "").Replace(" ", "")
				Dim telefoneFixo As String = ""
				Dim telefoneMovel As String = ""
				If telefonicoElmt IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(telefonicoValue) Then
					' Only a leading 9 is tested after removing spaces: "912 000 000" becomes
					' mobile "912000000", while a value starting with 2 goes to the fixed number;
					' the other field stays empty.
					If telefonicoValue.StartsWith("9") Then
						telefoneMovel = telefonicoValue
					Else
						telefoneFixo = telefonicoValue
					End If
				End If
				dto.EncEdc_Telf = telefoneFixo
				dto.EncEdc_Telm = telefoneMovel
			End If

			' Consents are parsed from the whole candidature, so they are filled even when there
			' is no EncarregadoEducacao element.
			dto.EncEdc_Consentimentos = ParseConsentimentosFromXml(n)

			dto.CodEscola = TryGetInnerText(escola("CodEscola"), "")
			dto.NomeEscola = TryGetInnerText(escola("NomeEscola"), "")
			dto.NomeCurso = TryGetInnerText(escola("Curso"), "")
			' The raw portal year is kept trimmed next to the internal year used by Ler for
			' filtering.
			dto.AnoEscolaridadePortal = TryGetInnerText(escola("AnoEscolaridade"), "").Trim()

			Dim infoAdicionalElmt As XmlElement = n("InformacaoAdicional")
			' Abono bracket and special-needs flag stay at their defaults when InformacaoAdicional
			' is absent.
			If infoAdicionalElmt Is Nothing = False Then
				dto.EscalaoAbonoFamilia = TryGetInnerText(infoAdicionalElmt("EscalaoAbonoFamilia"), "")
				dto.Aluno_NEE = StringToBool(TryGetInnerText(infoAdicionalElmt("NecessEspecificas"), ""))
			End If

			Return dto
		End Function

	End Class
End Namespace
