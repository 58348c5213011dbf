' Fetches enrollment entries for one school and year from the portal Client, filters them and maps
' each accepted entry to a DTO.Matricula, returning the list wrapped in a DadosImportacao.
' ListarDadosParaImportacao drives the whole flow: it returns early when the portal call yields
' nothing, an error or no entries, skips entries that fail the placement, school-year or duplicate
' checks, then copies and normalises student, guardian, consent and extra fields through
' MatriculasBaseBase helpers. After the loop it checks the mapped school codes against the codes
' loaded from DALIDENT.EscolasAgrupamentoCollection and reports the unknown ones. DadosImportacao
' carries the validity flag, message, list and that report to the caller.
Imports System.Collections.Generic
Imports InovarDal
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.API.PortalMatriculas
Imports TalroZo.API.PortalMatriculas.Models
Imports TalroZo.EnsinoBasico
Imports TalroZo.Importacao.MatriculaElectronica.DTO

Namespace Importacao.MatriculaElectronica.Api
    ''' <summary>
    ''' Holds no state; its functions are Shared, so calls need no instance and share nothing
    ''' between them.
    ''' </summary>
    Public Class ImportadorMatriculas


        ''' <summary>
        ''' Every exit builds a DadosImportacao around listaMatriculas, which is empty on the early
        ''' exits. IsValid is False only when the call returns Nothing or an invalid result that
        ''' carries a message; an empty feed, or one where every entry is filtered out, is still
        ''' valid with "Sem dados para importar.".
        ''' </summary>
        Public Shared Function ListarDadosParaImportacao(anoParaImportacao As AnosParaImportacao, codEscola As String) As DadosImportacao

            ' Created before the portal call so that even failure results carry an empty list
            ' rather than Nothing.
            Dim listaMatriculas = New List(Of DTO.Matricula)


            Dim service = New Client()
            Dim result = service.GetAll(anoParaImportacao, codEscola)


            If (result Is Nothing) Then
                Return New DadosImportacao(False, "Não foi possível obter os dados para importar.", listaMatriculas)
            End If

            ' An invalid result with a blank message does not return here and goes on to be read
            ' like a valid one.
            If Not result.IsValid AndAlso Not String.IsNullOrWhiteSpace(result.Message) Then
                Return New DadosImportacao(False, result.Message, listaMatriculas)
            End If

            If Not (result.ResultObject.Entradas.Any()) Then
                Return New DadosImportacao(True, "Sem dados para importar.", listaMatriculas)
            End If

            ' Collects the distinct school codes of accepted entries; after the loop only whether
            ' it is empty is consulted.
            Dim escolasIdentificadasMatricula As List(Of Int64) = New List(Of Int64)()

            ' Loaded once before the loop and shared by every GetTipoDoc call, for both student
            ' and guardian documents.
            Dim dicTipoDoc As Dictionary(Of Integer, Integer) = MatriculasBaseBase.DaTipoDoc()


            For Each uof As IEntradaMatricula In result.ResultObject.Entradas

                ' Filters run in order: no id or student, then no placed school (Colocado read
                ' through StringToBool), then a school year that does not match the selection,
                ' then a repeated id; entries failing any of them never reach the output.
                If (String.IsNullOrWhiteSpace(uof.IdMatricula) OrElse uof.Aluno Is Nothing) Then
                    Continue For
                End If

                If uof.Escola Is Nothing OrElse Not MatriculasBaseBase.StringToBool(uof.Escola.Colocado) Then
                    Continue For
                End If

                ' A missing year becomes an empty string, which ValidarAnoEscolaridade treats like
                ' PRESC outside the CP, CEF and PIEF modalities.
                Dim anoEscolaridadePortal = If(uof.Escola.AnoEscolaridade IsNot Nothing, uof.Escola.AnoEscolaridade, "")

                If (Not ValidarAnoEscolaridade(anoParaImportacao.IdAno, anoEscolaridadePortal, anoParaImportacao.Modalidade)) Then
                    Continue For
                End If

                '' Evitar duplicados
                If listaMatriculas.Any(Function(x) x.Aluno_ID_Matricula_Str = uof.IdMatricula) Then
                    ' Only the first entry with a given IdMatricula is kept; later ones are
                    ' skipped whatever their content.
                    Continue For
                End If

                ' Recorded only after every filter has passed, so it reflects accepted entries
                ' only.
                escolasIdentificadasMatricula.AddWhenNotExists(uof.Escola.CodEscola)
                Dim entradaMilaLia = New DTO.Matricula()

                If Not String.IsNullOrWhiteSpace(uof.Aluno.Foto) Then
                    entradaMilaLia.Aluno_UrlFoto = uof.Aluno.Foto
                End If
                '' codigo matricula
                entradaMilaLia.Aluno_ID_Matricula_Str = uof.IdMatricula

                '' num documento
                entradaMilaLia.Aluno_Doc = Trim(UnNullifyString(uof.Aluno.NumDoc))

                '' nif
                Dim aux As String = Trim(UnNullifyString(uof.Aluno.NumNif))
                ' A NIF of "0" is blanked so that "0" and a missing NIF reach UtilService.CInteger
                ' as the same empty string.
                If Trim(aux) = "0" Then aux = ""
                entradaMilaLia.Aluno_NIF = UtilService.CInteger(aux)

                '' nome aluno
                entradaMilaLia.Aluno_NomeProprio = Trim(UnNullifyString(uof.Aluno.NomeProprio)) & " " & Trim(UnNullifyString(uof.Aluno.Apelido))

                '' genero aluno    
                entradaMilaLia.Aluno_Sexo = uof.Aluno.Sexo

                '' data nascimento
                entradaMilaLia.Aluno_DataNascimento = uof.Aluno.DataNascimento

                '' cod escola
                entradaMilaLia.CodEscola = uof.Escola.CodEscola.ToString()

                '' nome escola
                entradaMilaLia.NomeEscola = uof.Escola.NomeEscola

                '' parentesco EE
                entradaMilaLia.EncEdc_Parentesco = MatriculasBaseBase.GetParentescoPortal(UnNullifyString(uof.Aluno.TipoRelacaoEE))

                '' ano de escolaridade
                entradaMilaLia.NomeCurso = uof.Escola.Curso
                ' Stored trimmed, while the year check above received the untrimmed value.
                entradaMilaLia.AnoEscolaridadePortal = anoEscolaridadePortal.Trim()

                '' Validade Doc
                '' - Aluno_ValidadeDoc
                entradaMilaLia.Aluno_ValidadeDoc = uof.Aluno.DataValidadeDoc

                '' localidade do concelho da residencia [Nota: Morada no DTO]
                entradaMilaLia.Aluno_CodConcelho = uof.Aluno.ConcelhoMorada

                '' naturalidade
                entradaMilaLia.Aluno_NaturalidadePaisSigla = Trim(UnNullifyString(uof.Aluno.Naturalidade))

                '' nacionalidade
                entradaMilaLia.Aluno_NacionalidadeSigla = Trim(UnNullifyString(uof.Aluno.Nacionalidade))

                '' informacao geral do aluno
                entradaMilaLia.Aluno_CP3 = MatriculasBaseBase.TrataCP3(UnNullifyString(uof.Aluno.Cp3))
                entradaMilaLia.Aluno_CP4 = MatriculasBaseBase.TrataCP4(UnNullifyString(uof.Aluno.Cp4))
                entradaMilaLia.Aluno_CPLocalidade = uof.Aluno.LocalPostal

                entradaMilaLia.Aluno_Residencia = uof.Aluno.Morada

                entradaMilaLia.Aluno_NumBeneficiario = MatriculasBaseBase.TrataTexto(UnNullifyString(uof.Aluno.NumSns), 20)

                '' Se vier sem niss (e devia vir com niss), mete o NumCGA
                Dim numNiss = uof.Aluno.NumNiss
                ' The guardian section may be absent, so its CGA number is read only when it
                ' exists.
                Dim numCGA = If(uof.EncarregadoEducacao IsNot Nothing, uof.EncarregadoEducacao.NumCga, Nothing)
                ' Subsidy defaults to Nenhum; the student's NISS wins over the guardian's CGA, and
                ' with neither present Aluno_NumSubsidio is left unset.
                entradaMilaLia.Aluno_IDTipoSubsidio = TipoSubsidio.Nenhum
                If Not String.IsNullOrWhiteSpace(numNiss) Then
                    entradaMilaLia.Aluno_NumSubsidio = numNiss
                    entradaMilaLia.Aluno_IDTipoSubsidio = TipoSubsidio.NISS
                ElseIf Not String.IsNullOrWhiteSpace(numCGA) Then
                    entradaMilaLia.Aluno_NumSubsidio = numCGA
                    entradaMilaLia.Aluno_IDTipoSubsidio = TipoSubsidio.CGA
                End If

                '' ID_DOC
                Dim tipoDocAluno = If(uof.Aluno.TipoDoc IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(uof.Aluno.TipoDoc), uof.Aluno.TipoDoc, "0")
                ' A blank TipoDoc is passed as "0"; Aluno_ID_Doc is set only when GetTipoDoc
                ' returns a value and otherwise keeps the DTO default.
                Dim idDocAluno = MatriculasBaseBase.GetTipoDoc(entradaMilaLia.Aluno_Doc, tipoDocAluno, dicTipoDoc)
                If (idDocAluno.HasValue) Then
                    entradaMilaLia.Aluno_ID_Doc = idDocAluno.Value
                End If


                '' email da ficha matricula
                entradaMilaLia.Aluno_Email = uof.Aluno.Email
                '' telemovel
                entradaMilaLia.Aluno_Telm = UnNullifyString(uof.Aluno.ContactoEmergencia).Replace(" ", "")
                ' Spaces are stripped from both numbers; the mobile field takes the emergency
                ' contact.
                entradaMilaLia.Aluno_Telf = UnNullifyString(uof.Aluno.Telefone).Replace(" ", "")

                '' CEI
                entradaMilaLia.Aluno_CEI = MatriculasBaseBase.StringToBool(uof.Aluno.Pei)

                '' observacoes (motivo da transferencia)
                If uof.AnoAnterior IsNot Nothing AndAlso uof.AnoAnterior.MotivoTransferencia IsNot Nothing Then
                    ' The previous year's transfer reason becomes the observation only when both
                    ' that section and the reason are present.
                    entradaMilaLia.Aluno_Observacao = uof.AnoAnterior.MotivoTransferencia
                End If

                '' dados do encarregado de educação
                If uof.EncarregadoEducacao IsNot Nothing Then

                    ' Guardian fields are filled only when this section exists; unlike the student
                    ' name, the parts are joined with a space without trimming.
                    entradaMilaLia.EncEdc_NomeProprio = $"{UnNullifyString(uof.EncarregadoEducacao.NomeProprio)} {UnNullifyString(uof.EncarregadoEducacao.Apelido)}"
                    ' Resolved with the already-mapped parentesco and student sex as extra inputs,
                    ' so those assignments must stay above this line.
                    entradaMilaLia.EncEdc_Sexo = MatriculasBaseBase.TryGetSexoEE(uof.EncarregadoEducacao.Sexo, entradaMilaLia.EncEdc_Parentesco, entradaMilaLia.Aluno_Sexo)
                    entradaMilaLia.EncEdc_DataNascimento = uof.EncarregadoEducacao.DataNascimento

                    entradaMilaLia.EncEdc_NaturalidadePaisSigla = uof.EncarregadoEducacao.Naturalidade

                    entradaMilaLia.EncEdc_NacionalidadeSigla = uof.EncarregadoEducacao.Nacionalidade
                    entradaMilaLia.EncEdc_CP3 = MatriculasBaseBase.TrataCP3(UnNullifyString(uof.EncarregadoEducacao.Cp3Residencia))
                    entradaMilaLia.EncEdc_CP4 = MatriculasBaseBase.TrataCP4(UnNullifyString(uof.EncarregadoEducacao.Cp4Residencia))
                    entradaMilaLia.EncEdc_CPLocalidade = uof.EncarregadoEducacao.LocalPostalResidencia

                    entradaMilaLia.EncEdc_CodDistrito = uof.EncarregadoEducacao.DistritoMorada
                    entradaMilaLia.EncEdc_CodConcelho = uof.EncarregadoEducacao.ConcelhoMorada
                    ' When the street address is blank the postal locality stands in for it, which
                    ' needs EncEdc_CPLocalidade assigned first.
                    entradaMilaLia.EncEdc_Residencia = If(String.IsNullOrWhiteSpace(uof.EncarregadoEducacao.MoradaResidencia), entradaMilaLia.EncEdc_CPLocalidade, uof.EncarregadoEducacao.MoradaResidencia)


                    entradaMilaLia.EncEdc_Doc = uof.EncarregadoEducacao.NumDoc

                    '' ID_DOC
                    Dim tipoDocEe = If(uof.EncarregadoEducacao.TipoDoc IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(uof.EncarregadoEducacao.TipoDoc), uof.EncarregadoEducacao.TipoDoc, "0")
                    ' Same document-type resolution as for the student, sharing dicTipoDoc and the
                    ' "0" default.
                    Dim idDocEE = MatriculasBaseBase.GetTipoDoc(entradaMilaLia.EncEdc_Doc, tipoDocEe, dicTipoDoc)
                    If (idDocEE.HasValue) Then
                        entradaMilaLia.EncEdc_ID_Doc = idDocEE.Value
                    End If

                    entradaMilaLia.EncEdc_NIF = uof.EncarregadoEducacao.NumNif
                    entradaMilaLia.EncEdc_Email = uof.EncarregadoEducacao.Email
                    entradaMilaLia.EncEdc_Telm = uof.EncarregadoEducacao.Telemovel

                    entradaMilaLia.EncEdc_Niss = uof.EncarregadoEducacao.NumNiss

                End If


                '' Consentimentos
                '' - EncEdc_Consentimentos
                If uof.Consentimentos IsNot Nothing Then
                    ' All eight keys are always added, with missing answers as empty strings, so
                    ' ParseConsentimentos always receives the same fixed set of keys.
                    Dim dictIn = New Dictionary(Of String, String)()
                    dictIn.Add("ConsentimentoA", If(uof.Consentimentos.ConsentimentoA, ""))
                    dictIn.Add("ConsentimentoB", If(uof.Consentimentos.ConsentimentoB, ""))
                    dictIn.Add("ConsentimentoC", If(uof.Consentimentos.ConsentimentoC, ""))
                    dictIn.Add("ConsentimentoD", If(uof.Consentimentos.ConsentimentoD, ""))
                    dictIn.Add("ConsentimentoE", If(uof.Consentimentos.ConsentimentoE, ""))
                    dictIn.Add("ConsentimentoF", If(uof.Consentimentos.ConsentimentoF, ""))
                    dictIn.Add("ConsentimentoG", If(uof.Consentimentos.ConsentimentoG, ""))
                    dictIn.Add("ConsentimentoH", If(uof.Consentimentos.ConsentimentoH, ""))
                    entradaMilaLia.EncEdc_Consentimentos = MatriculasBaseBase.ParseConsentimentos(dictIn)
                End If

                ' Without this section EscalaoAbonoFamilia and Aluno_NEE keep their DTO defaults.
                If uof.InformacaoAdicional IsNot Nothing Then
                    '' Escalao de Apoio Social
                    '' - EscalaoAbonoFamilia
                    entradaMilaLia.EscalaoAbonoFamilia = UnNullifyString(uof.InformacaoAdicional.EscalaoAbonoFamilia)

                    '' NEE
                    entradaMilaLia.Aluno_NEE = MatriculasBaseBase.StringToBool(uof.InformacaoAdicional.NecessEspecificas)

                End If

                listaMatriculas.Add(entradaMilaLia)
            Next

            ' Reached with an empty list when every entry was filtered out; that case is reported
            ' as success with no data rather than as an error.
            If listaMatriculas.Any() AndAlso escolasIdentificadasMatricula.Any() Then


                ' The known school codes are read from the database on each call, only after the
                ' portal data has been mapped.
                Dim listaEscolasWhere = New DALIDENT.EscolasAgrupamentoCollection().Load().Select(Function(x) x.CodigoEscola).Distinct.ToList()

                ' Entries whose CodEscola is not among the loaded codes are kept once per
                ' CodEscola.
                Dim escolasNaoIdentificadasMatricula = (listaMatriculas.FindAll(Function(x) Not listaEscolasWhere.Contains(x.CodEscola))).Distinct(Function(x) x.CodEscola)
                Dim hasEscolasNaoEncontradas = escolasNaoIdentificadasMatricula.Any()

                ' The unknown codes are joined into one message; when none are missing the message
                ' is empty and the flag is False.
                Dim msgEscolasNaoEncontradas As String = If(hasEscolasNaoEncontradas, "Os seguintes códigos de escola não foram identificados: " & String.Join(", ", escolasNaoIdentificadasMatricula.ToList()) & ".", "")

                ' Success carries an empty Message; unknown schools are reported separately and do
                ' not make the result invalid.
                Return New DadosImportacao(True, "", listaMatriculas, hasEscolasNaoEncontradas, msgEscolasNaoEncontradas)


            Else
                Return New DadosImportacao(True, "Sem dados para importar.", listaMatriculas)
            End If

        End Function

        ''' <summary>
        ''' Modalities CP, CEF and PIEF ignore the portal year and match only fixed selected ids
        ''' (17, 999 and 998); the modality test is case-sensitive. Otherwise a blank or PRESC year,
        ''' in any case, matches ids 1 or 2, and a numeric year matches its value plus 4: for "7", 7
        ''' + 4 = 11, so only id 11 passes.
        ''' </summary>
        Private Shared Function ValidarAnoEscolaridade(idAnoSelecionado As Integer, anoEscolaridade As String, modalidade As String) As Boolean

            If (modalidade = "CP") Then
                Return idAnoSelecionado = 17

            ElseIf (modalidade = "CEF") Then
                Return idAnoSelecionado = 999
            ElseIf (modalidade = "PIEF") Then
                Return idAnoSelecionado = 998
            Else
                If String.IsNullOrWhiteSpace(anoEscolaridade) OrElse anoEscolaridade.ToUpper() = "PRESC" Then
                    Return {1, 2}.Contains(idAnoSelecionado)
                End If

                Dim anoEscolaridadeInteiro = 0
                ' An unparsable year leaves 0, which maps to a required id of 0, so such entries
                ' pass only when the selected id is 0.
                Integer.TryParse(anoEscolaridade, anoEscolaridadeInteiro)

                Return idAnoSelecionado = If(anoEscolaridadeInteiro > 0, anoEscolaridadeInteiro + 4, 0)
            End If

        End Function


    #Region "DadosImportacao"

            ''' <summary>
            ''' IsValid and Message describe the outcome of the portal call, the list holds the
            ''' mapped entries, and the two school fields report codes not found locally.
            ''' </summary>
            Public Class DadosImportacao
            Public Property IsValid As Boolean = True
            Public Property Message As String

            Public Property ListaDTOMatriculas As List(Of DTO.Matricula)


        Public Property HasEscolasNaoEncontradas As Boolean
        Public Property MsgEscolasNaoEncontradas As String

        ''' <summary>
        ''' Resets the unknown-school fields to False and an empty string, so results built without
        ''' them never hold Nothing there.
        ''' </summary>
        Public Sub New(isValid As Boolean, message As String, listaDTOMatriculas As List(Of DTO.Matricula))

                Me.IsValid = isValid
                Me.Message = message
                Me.ListaDTOMatriculas = listaDTOMatriculas

                Me.HasEscolasNaoEncontradas = False
                Me.MsgEscolasNaoEncontradas = ""

            End Sub

            ''' <summary>
            ''' Chains to the three-argument constructor first, then overwrites the unknown-school
            ''' fields with the given values.
            ''' </summary>
            Public Sub New(isValid As Boolean, message As String, listaDTOMatriculas As List(Of DTO.Matricula), hasEscolasNaoEncontradas As Boolean, msgEscolasNaoEncontradas As String)
                Me.New(isValid, message, listaDTOMatriculas)
                Me.HasEscolasNaoEncontradas = hasEscolasNaoEncontradas
                Me.MsgEscolasNaoEncontradas = msgEscolasNaoEncontradas

            End Sub

        End Class
    #End Region

End Class
End Namespace
