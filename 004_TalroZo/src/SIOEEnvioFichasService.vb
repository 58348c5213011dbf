' Converts spreadsheet records for one school, year and month into worker records, validates them,
' and either submits the ready ones to the SIOE private service or only serializes the SOAP
' requests as a simulation. Both paths fill a shared list of context lines and a dictionary of
' files. GravaPacote then turns them into a zip package, masking the client key and writing the
' package to disk. During sending, one message-capture object is cleared before each record and
' read after it, so each record keeps its own request and response. Records that failed validation
' are never sent, but they still appear in the summary and the package.
Imports System.Globalization
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports TalroZo.SIOEPrivateWebService
Imports TalroZo.SIOEService
Imports Newtonsoft.Json

Public Class SIOEEnvioFichasService
    ''' <summary>
    ''' In the code here this constant only sets the environment label in the context text; the
    ''' proxy calls below pass False themselves.
    ''' </summary>
    Const UsarAmbienteProducao As Boolean = False

    ''' <summary>
    ''' Shared request serializer, used only by SerializaPedido to build the simulated SOAP bodies.
    ''' </summary>
    Shared ReadOnly SerializadorPedido As New DataContractSerializer(GetType(SIOEPrivateWebService.SubmitFichaTrabalhadorRequest))

    Shared Function Executa(pedido As SIOEEnvioPedido) As SIOEEnvioResultado
        ' Loads the data for the request's year, month and school, then runs the same flow as the
        ' overload that receives the data already filtered.
        Return Executa(pedido, GetDados(pedido.Ano, pedido.Mes, pedido.IdEscola))
    End Function

    ''' <param name="dados">Já filtrados pelo Ano/Mês/IdEscola do pedido</param>
    Shared Function Executa(pedido As SIOEEnvioPedido, dados As List(Of DadosSIOE)) As SIOEEnvioResultado
        Dim resultado As New SIOEEnvioResultado()

        ' Resultado: ficheiros (nome -> conteúdo) que vão para o pacote
        Dim ficheiros As New Dictionary(Of String, String)
        ' These lines become contexto.txt in the package; more lines are appended below as
        ' filtering, sending and summarising proceed.
        Dim contexto = {
            String.Format("Data/hora: {0:dd-MM-yyyy HH:mm:ss}", DateTime.Now),
            String.Format("Versão do programa: {0}", pedido.VersaoPrograma),
            String.Format("Utilizador: {0}", pedido.Utilizador),
            String.Format("Escola (Id): {0}", pedido.IdEscola),
            String.Format("Período de referência: {0}", GetDataReferenciaStr(pedido.Ano, pedido.Mes)),
            String.Format("Modo: {0}", If(pedido.Enviar, "envio", "simulação")),
            String.Format("Ambiente: {0}", If(UsarAmbienteProducao, "produção (P)", "qualidade (PP)")),
            String.Format("Endereço: {0}", If(pedido.EnderecoTeste, SIOESyncProxy.GetEndereco("SioePrivateQueries", False).Uri.ToString())),
            String.Format("Versão do contrato: {0}", "1.2"),
            String.Format("Registos do Excel: {0}", dados.Count)
        }.ToList()

        ' Filtro de NIFs: reduz os dados a enviar
        dados = FiltraNifs(dados, pedido.NIFs, contexto)

        '
        ' Convertemos e validamos
        '
        resultado.Fichas =
            SIOEFichaValidador.ConverteEValida(dados, pedido.Ano, pedido.Mes).
            Select(Function(c) New SIOEFichaEnvio() With {.Convertida = c, .Estado = If(c.Bloqueada, SIOEEstadoFicha.Bloqueada, SIOEEstadoFicha.Pronta)}).ToList

        ' O código SIOE consta na ficha. Aproveitamos para o mostrar no contexto.
        Dim fichaComCodigo As FichaTrabalhador = (
            From f In resultado.Fichas.Select(Function(fe) fe.Convertida.Ficha)
            Where Not String.IsNullOrWhiteSpace(f.CodigoSIOE)
            ).FirstOrDefault()
        ' Taken from the first record with a non-blank code; it is Nothing when there is none, and
        ' the package name then uses "semcodigo".
        Dim codigoSIOE As String = fichaComCodigo?.CodigoSIOE

        contexto.Add(String.Format("Código SIOE (entidade pagadora): {0}", codigoSIOE))
        contexto.Add(String.Format("Código SIOE unidade local: {0}", fichaComCodigo?.ExercicioFuncoes?.CodigoSIOEUnidadeLocal))

        If pedido.Enviar Then

            '
            ' Envio de fichas
            '
            Envia(pedido, codigoSIOE, resultado, ficheiros, contexto)
        Else

            '
            ' Simulação: preparamos os pedidos SOAP como se fizéssemos chamadas
            ' ao SIOE (sem as fazer)
            '
            For Each f In resultado.Fichas.Where(Function(x) x.Estado = SIOEEstadoFicha.Pronta)
                ' Only ready records get a request here, so blocked records produce no pedido.xml.
                ' The client key shows as "***" in this request.
                f.Pedido = SerializaPedido(f.Convertida.Ficha)
            Next
        End If
        ' Appended after sending so the summary reflects the final state of every record.
        contexto.Add(resultado.Resumo)

        ' The package is written in both modes, including when every record was blocked or
        ' rejected.
        GravaPacote(pedido, resultado, ficheiros, contexto, codigoSIOE)

        Return resultado
    End Function

    ''' <summary>Descreve no contexto o filtro aplicado e devolve uma nova coleção com os DadosSIOE dos NIFs especificados
    ''' (se houver NIFs; senão devolve directamente dados).</summary>
    Private Shared Function FiltraNifs(dados As List(Of DadosSIOE), nifs As String, contexto As List(Of String)) As List(Of DadosSIOE)
        ' NIFs da string (separados por , ; ou espaços)
        Dim nifsFiltro As New HashSet(Of String)(Regex.Split(If(nifs, ""), "[\s,;]+").Where(Function(n) n <> ""))
        ' A Nothing or blank string, or one with only separators, yields an empty set and the
        ' original list is returned unchanged. For example, " 1,2; 3" splits into "1", "2" and
        ' "3", with the empty piece from the leading space dropped.
        If Not nifsFiltro.Any() Then Return dados

        contexto.Add(String.Format("Filtro de NIFs: {0}", String.Join(", ", nifsFiltro)))
        ' The match is an exact string comparison against the worker's NIF, so a NIF written
        ' differently in the filter will not match.
        Dim dadosFiltrados As List(Of DadosSIOE) = dados.Where(Function(d) nifsFiltro.Contains(d.Trabalhador.Dados.GetNIF())).ToList()

        ' Nota se não houver dados para um NIF
        nifsFiltro.ExceptWith(dadosFiltrados.Select(Function(d) d.Trabalhador.Dados.GetNIF()))
        ' Whatever is left after ExceptWith had no record. For example, with filter {A, B} and
        ' only A found, a note is added for B alone.
        For Each nif In nifsFiltro
            contexto.Add(String.Format("NIF {0}: não encontrado nos registos do Excel", nif))
        Next

        Return dadosFiltrados
    End Function

    ''' <summary>Envia as fichas. O argumento resultado resulta alterado com os resultados do envio.</summary>
    Private Shared Sub Envia(pedido As SIOEEnvioPedido, codigoSIOE As String,
                             resultado As SIOEEnvioResultado,
                             ficheiros As Dictionary(Of String, String),
                             contexto As List(Of String))
        '
        ' Abre client para o provedor de serviços privados do SIOE
        '
        Dim captura As New SIOECapturaMensagens()
        ' The capture object is passed to the client so every request and response is recorded;
        ' Recria passes it again so recreated clients keep recording into the same object.
        Dim client = SIOESyncProxy.CriaClientePrivado(False, captura, pedido.EnderecoTeste)

        Try

            '
            ' Consultamos os períodos de referência da ficha de trabalhador (apenas informativo)
            '
            Dim periodosFichaTrabalhador As ListPeriodosReferenciaFichaTrabalhadorResponse = Nothing
            ' This query only produces warnings. If it throws, the error goes to the context and
            ' sending continues, with the client recreated if it faulted.
            Try
                periodosFichaTrabalhador =
                    SIOESyncProxy.Executar(client.InnerChannel, False,
                        Function() client.ListPeriodosReferenciaFichaTrabalhador(New ListPeriodosReferenciaFichaTrabalhadorRequest() With
                            {.ClientKey = pedido.ClientKey,
                             .Version = "1.2",
                             .ApenasAbertos = False,
                             .CodigoSIOE = codigoSIOE
                            }))
                If periodosFichaTrabalhador IsNot Nothing AndAlso Not periodosFichaTrabalhador.Sucesso Then
                    contexto.Add("AVISO: ListPeriodosReferenciaFichaTrabalhador devolveu erros: " & String.Join(" | ", If(periodosFichaTrabalhador.Erros, New SIOEServiceError() {}).Select(Function(e) String.Format("{0} - {1}", e.Codigo, e.Mensagem))))
                End If
                ' Emitimos aviso se não encontrar o período como aberto na lista de períodos de referência.
                If Not If(periodosFichaTrabalhador?.PeriodosReferencia, New PeriodoReferencia() {}).
                    Any(Function(p) PeriodoCorresponde(p.DataReferencia, pedido.Ano, pedido.Mes) AndAlso Not If(p.Estado, "").StartsWith("Fech", StringComparison.OrdinalIgnoreCase)) Then
                    contexto.Add(String.Format("AVISO: o período {0} não aparece como aberto em ListPeriodosReferenciaFichaTrabalhador", GetDataReferenciaStr(pedido.Ano, pedido.Mes)))
                End If

            Catch ex As Exception
                contexto.Add("AVISO: erro em ListPeriodosReferenciaFichaTrabalhador: " & String.Join(" | ", SIOESyncProxy.DescreverErro(ex)))
                '
                ' No caso deste método falhar, mesmo assim continuamos
                '
                client = Recria(client, captura, pedido)
            End Try
            ' Saved whether the query succeeded or not, holding whatever messages the capture
            ' object recorded.
            ficheiros("periodos.xml") = Pedido_Resposta(captura)
            ficheiros("wsdl/SIOEService.wsdl") = SIOESyncProxy.ObtemWsdl(False, pedido.EnderecoTeste)

            '
            ' Enviamos cada uma das fichas válidas
            '
            For Each f In resultado.Fichas.Where(Function(x) x.Estado = SIOEEstadoFicha.Pronta)

                ' Clearing first ensures the request and response read after the call belong to
                ' this record, not to the previous one or the period query.
                captura.Limpa()

                Dim inicioEnvio As Stopwatch = Stopwatch.StartNew
                Try
                    Dim ficha = f.Convertida.Ficha
                    Dim resposta As SIOEResponse =
                        SIOESyncProxy.Executar(client.InnerChannel, False,
                            Function() client.SubmitFichaTrabalhador(New SubmitFichaTrabalhadorRequest() With {.ClientKey = pedido.ClientKey, .Version = "1.2", .FichaTrabalhador = ficha}))
                    f.ErrosSIOE = If(resposta?.Erros, New SIOEServiceError() {}).Select(Function(e) String.Format("{0} - {1}", e.Codigo, e.Mensagem)).ToList
                    ' A Nothing response counts as rejected, as does one without Sucesso; the SIOE
                    ' errors are kept as "code - message" strings.
                    f.Estado = If(resposta IsNot Nothing AndAlso resposta.Sucesso, SIOEEstadoFicha.EnviadaOK, SIOEEstadoFicha.Rejeitada)

                Catch ex As Exception
                    ' An exception marks only this record; the loop moves on to the next one.
                    f.Estado = SIOEEstadoFicha.Excecao
                    f.Detalhe = String.Join(" | ", SIOESyncProxy.DescreverErro(ex))
                    '
                    ' Recria o cliente se o canal ficou em falha
                    '
                    client = Recria(client, captura, pedido)
                End Try
                ' Tempo de envio, pedido e resposta capturados
                f.DuracaoMs = inicioEnvio.ElapsedMilliseconds
                f.Pedido = captura.UltimoPedido
                ' When nothing was captured, the exception description stands in for the response,
                ' so resposta.xml may hold plain text rather than XML.
                f.Resposta = If(captura.UltimaResposta, f.Detalhe)
            Next

        Finally
            ' Closes the current client, which may be a recreated one from a failure.
            SIOESyncProxy.Fechar(client)
        End Try
    End Sub

    Private Shared Function Recria(client As SIOEServiceClient, captura As SIOECapturaMensagens, pedido As SIOEEnvioPedido) As SIOEServiceClient
        ' A client that has not faulted is reused as is; only a faulted one is closed and
        ' replaced.
        If client.State <> CommunicationState.Faulted Then Return client
        SIOESyncProxy.Fechar(client)
        Return SIOESyncProxy.CriaClientePrivado(False, captura, pedido.EnderecoTeste)
    End Function

    ''' <summary>Verifica se o valor em 'valor' (caso seja uma data) é do mesmo período que em 'ano' e 'mes'.</summary>
    Private Shared Function PeriodoCorresponde(valor As String, ano As Integer, mes As Integer) As Boolean
        If String.IsNullOrWhiteSpace(valor) Then Return False
        ' A quick text check comes first. For month 3, it searches for "03/" followed by the year,
        ' or for the year followed by "-03".
        If valor.Contains($"{mes:00}/{ano}") OrElse valor.Contains($"{ano}-{mes:00}") Then Return True

        Dim d As Date
        ' Otherwise the whole value must parse in the invariant culture to a date with the same
        ' year and month.
        Return Date.TryParse(valor, CultureInfo.InvariantCulture, DateTimeStyles.None, d) AndAlso d.Year = ano AndAlso d.Month = mes
    End Function

    Private Shared Function Pedido_Resposta(captura As SIOECapturaMensagens) As String
        ' Request and response are separated by XML comment markers, so the file reads as one
        ' document for both messages.
        Return String.Format("<!-- pedido -->{0}{1}{2}<!-- resposta -->{3}{4}", vbNewLine, captura.UltimoPedido, vbNewLine, vbNewLine, captura.UltimaResposta)
    End Function

    Private Shared Function SerializaPedido(ficha As FichaTrabalhador) As String
        Dim pedido As New SubmitFichaTrabalhadorRequest() With {.ClientKey = "***", .Version = "1.2", .FichaTrabalhador = ficha}
        Dim sb As New StringBuilder
        ' Indented output without an XML declaration, matching a readable request body.
        Using w As XmlWriter = XmlWriter.Create(sb, New XmlWriterSettings() With {.Indent = True, .OmitXmlDeclaration = True})
            SerializadorPedido.WriteObject(w, pedido)
        End Using
        Return sb.ToString
    End Function

    Private Shared Sub GravaPacote(pedido As SIOEEnvioPedido,
                                   resultado As SIOEEnvioResultado,
                                   ficheiros As Dictionary(Of String, String),
                                   contexto As List(Of String),
                                   codigoSIOE As String)
        ficheiros("contexto.txt") = String.Join(vbNewLine, contexto)
        ' The U+FEFF byte order mark is prepended so readers of the CSV detect the Unicode
        ' encoding and show accented headers correctly.
        ficheiros("resumo.csv") = ChrW(&HFEFF) & ResumoCsv(resultado)
        For i = 0 To resultado.Fichas.Count - 1
            Dim f = resultado.Fichas(i)
            ' Numbered by position in Fichas, starting at 1 with three digits. For example, the
            ' first record with NIF N and IdPessoal P gives "fichas/001_N_P_"; beyond 999 the
            ' number grows to four digits.
            Dim prefixo = String.Format("fichas/{0:000}_{1}_{2}_", i + 1, f.Convertida.NIF, f.Convertida.IdPessoal)
            ' O pedido/resposta SIOE são opcionais
            If f.Pedido IsNot Nothing Then ficheiros(prefixo & "pedido.xml") = f.Pedido
            If f.Resposta IsNot Nothing Then ficheiros(prefixo & "resposta.xml") = f.Resposta
            ' Every record gets a dados.json with its validation errors, warnings, conversions and
            ' source row, even when no request or response exists.
            ficheiros(prefixo & "dados.json") = JsonConvert.SerializeObject(New With {.Erros = f.Convertida.Erros, .Avisos = f.Convertida.Avisos, .Conversoes = f.Convertida.Conversoes, .DadosExcel = f.Convertida.Origem}, Newtonsoft.Json.Formatting.Indented)
        Next

        ' Nome do pacote e criação da pasta
        resultado.NomePacote = String.Format("SIOE_{0}_{1}{2:00}_{3}_{4:yyyyMMdd_HHmmss}.zip", If(String.IsNullOrWhiteSpace(codigoSIOE), "semcodigo", codigoSIOE), pedido.Ano, pedido.Mes, If(pedido.Enviar, "envio", "simulacao"), DateTime.Now)
        IO.Directory.CreateDirectory(pedido.PastaPacotes)
        resultado.CaminhoPacote = IO.Path.Combine(pedido.PastaPacotes, resultado.NomePacote)
        ' Every file's content passes through SemClientKey before compression, so the real client
        ' key never reaches the package.
        resultado.Pacote = Zip.CompressStrings(ficheiros.ToDictionary(Function(f) f.Key, Function(f) SemClientKey(f.Value, pedido.ClientKey)))
        IO.File.WriteAllBytes(resultado.CaminhoPacote, resultado.Pacote)
    End Sub

    Private Shared Function SemClientKey(texto As String, clientKey As String) As String
        ' An empty key is skipped because String.Replace throws on an empty search value.
        If String.IsNullOrEmpty(clientKey) Then Return texto
        Return texto.Replace(clientKey, "***")
    End Function

    Private Shared Function ResumoCsv(resultado As SIOEEnvioResultado) As String
        ' Wraps each value in double quotes and doubles any inner quotes, so a"b becomes "a""b";
        ' Nothing becomes an empty quoted field.
        Dim Escape = Function(v As Object) """" & Convert.ToString(v).Replace("""", """""") & """"
        Dim sb As New StringBuilder
        ' Fields are separated by semicolons, and multi-item fields are joined with " | " so they
        ' stay inside a single column.
        sb.AppendLine("NIF;IdPessoal;Nome;Estado;Erros de validação;Avisos;Erros SIOE;Detalhe;Duração (ms)")
        For Each f In resultado.Fichas
            sb.AppendLine(String.Join(";", {Escape(f.Convertida.NIF), Escape(f.Convertida.IdPessoal), Escape(f.Convertida.Nome), Escape(f.Estado), Escape(String.Join(" | ", f.Convertida.Erros)), Escape(String.Join(" | ", f.Convertida.Avisos)), Escape(String.Join(" | ", f.ErrosSIOE)), Escape(f.Detalhe), Escape(f.DuracaoMs)
                                           }))
        Next
        Return sb.ToString
    End Function

End Class
