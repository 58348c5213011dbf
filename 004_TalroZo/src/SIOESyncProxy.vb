' Builds and runs WCF clients for the SyncProxy services on a test or production host. Clients use
' HTTPS transport with large quotas. The server certificate is accepted when its thumbprint is
' listed, and otherwise it must pass chain trust. A Basic authorization header is added to each
' call when credentials exist. The usual sequence is CriaClientePrivado, then Executar, then
' Fechar, with DescreverErro turning failures into text. The per-thread field _certificadoRecusado
' carries a certificate refusal from the validator to DescreverErro. Executar and ObtemWsdl clear
' it first so older text is not reported.
Imports System.IdentityModel.Selectors
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.ServiceModel.Security
Imports TalroZo.SIOEPrivateWebService

Public Class SIOESyncProxy

    Public Const VERSAO_CONTRATO As String = "1.2"


    ' servidores SyncProxy
    Private Const IP_TESTES As String = "203.0.113.10"
    Private Const IP_PRODUCAO As String = "203.0.113.11"

    ' credenciais de autenticação
    Private Const CREDENCIAIS_TESTES = "<UTILIZADOR_TESTES>:<PASSWORD_TESTES>"
    Private Const CREDENCIAIS_PRODUCAO = ""

    ' thumbprints dos certificados permitidos
    Private Const THUMBPRINTS_PERMITIDOS As String = "CED29CB5C1D520AD6A9A406FC035109CACEE044B"

    ' serviços 
    Public Const SERVICO_PUBLICO As String = "SioePublicQueries"
    Public Const SERVICO_PRIVADO As String = "SioePrivateQueries"


    Public Shared Function GetEndereco(servico As String, usarAmbienteProducao As Boolean) As EndpointAddress
        Return New EndpointAddress(String.Format("https://{0}/SyncProxy/{1}", If(usarAmbienteProducao, IP_PRODUCAO, IP_TESTES), servico))
    End Function

    ''' <summary>
    ''' Custom mode hands every server certificate check to ValidadorCertificado, and revocation
    ''' lists are not consulted.
    ''' </summary>
    Public Shared Sub ConfigurarCertificado(credenciais As ClientCredentials)
        With credenciais.ServiceCertificate
            Dim autentificacao As New X509ServiceCertificateAuthentication()
            autentificacao.CertificateValidationMode = X509CertificateValidationMode.Custom
            autentificacao.CustomCertificateValidator = New ValidadorCertificado()

            ' desligar CRL revocation
            autentificacao.RevocationMode = X509RevocationMode.NoCheck

            .SslCertificateAuthentication = autentificacao
        End With
    End Sub

    ''' <summary>
    ''' The list is split on ';' and each entry is stripped of spaces and upper-cased, so "ab cd"
    ''' matches a thumbprint "ABCD". The incoming thumbprint is only upper-cased.
    ''' </summary>
    Private Shared Function ThumbprintPermitido(thumbprint As String) As Boolean
        Return THUMBPRINTS_PERMITIDOS.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries) _
                .Select(Function(t) t.Replace(" ", "").Trim().ToUpperInvariant()) _
                .Contains(thumbprint.ToUpperInvariant())
    End Function

    Private Class ValidadorCertificado
        Inherits System.IdentityModel.Selectors.X509CertificateValidator

        ''' <summary>
        ''' A listed thumbprint returns at once. Any other certificate must pass chain trust, or a
        ''' SecurityTokenValidationException is thrown that wraps the chain error.
        ''' </summary>
        Public Overrides Sub Validate(certificate As X509Certificate2)
            ' ver se o certificado está directamente na lista de permitidos
            If ThumbprintPermitido(certificate.Thumbprint) Then Return

            ' caso contrário, tentar validação normal via chain
            Try
                X509CertificateValidator.ChainTrust.Validate(certificate)
            Catch ex As Exception
                ' The text is stored as well as thrown, so DescreverErro can append it whichever
                ' exception the caller ends up catching.
                _certificadoRecusado =
                        String.Format("Certificado do SyncProxy recusado. Subject: {0} | Issuer: {1} | ",
                                        certificate.Subject, certificate.Issuer) _
                        + String.Format("Validade: {0:dd-MM-yyyy} a {1:dd-MM-yyyy} | Thumbprint: {2} | ",
                                        certificate.NotBefore, certificate.NotAfter, certificate.Thumbprint) _
                        + String.Format("Motivo: {0} | Para o aceitar, acrescentar o thumbprint a THUMBPRINTS_PERMITIDOS (SIOESyncProxy.vb).",
                                        ex.Message)

                Throw New System.IdentityModel.Tokens.SecurityTokenValidationException(_certificadoRecusado, ex)
            End Try
        End Sub
    End Class


    ''' <summary>
    ''' Each thread has its own value, so only DescreverErro on the same thread sees a refusal
    ''' recorded there.
    ''' </summary>
    <ThreadStatic>
    Private Shared _certificadoRecusado As String

    ' ======================================================================================================================

    Public Shared Function CriaClientePrivado(usarAmbienteProducao As Boolean, captura As SIOECapturaMensagens, Optional enderecoTeste As String = Nothing) As SIOEServiceClient
        Dim cliente As SIOEServiceClient
        If enderecoTeste IsNot Nothing AndAlso enderecoTeste.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Then
            Dim basicBinding = New BasicHttpBinding With {.MaxReceivedMessageSize = Int32.MaxValue}
            cliente = New SIOEServiceClient(basicBinding, New EndpointAddress(enderecoTeste))
        Else
            cliente = New SIOEServiceClient(GetBinding(), If(enderecoTeste Is Nothing, GetEndereco(SERVICO_PRIVADO, usarAmbienteProducao), New EndpointAddress(enderecoTeste)))
            ConfigurarCertificado(cliente.ClientCredentials)
        End If
        ' The capture object is added as an endpoint behaviour, so it sees this client's messages.
        If captura IsNot Nothing Then
            cliente.Endpoint.EndpointBehaviors.Add(captura)
        End If
        Return cliente
    End Function


    Public Shared Function ObtemWsdl(usarAmbienteProducao As Boolean, Optional enderecoTeste As String = Nothing) As String
        ' A test address, when given, replaces the computed service address as-is.
        Dim baseUri As String = If(enderecoTeste, GetEndereco(SERVICO_PRIVADO, usarAmbienteProducao).Uri.ToString())
        _certificadoRecusado = Nothing
        Try
            Dim wsdlRequest As System.Net.HttpWebRequest = System.Net.HttpWebRequest.Create(baseUri & "?wsdl")
            wsdlRequest.Timeout = 60000  ' 60 sec
            Dim autorizacao As String = GetAutorizacao(usarAmbienteProducao)
            If autorizacao IsNot Nothing Then
                wsdlRequest.Headers(System.Net.HttpRequestHeader.Authorization) = autorizacao
            End If
            ' This callback applies only to this request. It accepts a certificate with no SSL
            ' errors, or one whose thumbprint is listed.
            wsdlRequest.ServerCertificateValidationCallback = New Net.Security.RemoteCertificateValidationCallback(Function(s, cert, cadeia, erros) erros = SslPolicyErrors.None OrElse ThumbprintPermitido(New X509Certificate2(cert).Thumbprint))
            Using wsdlResponse As System.Net.WebResponse = wsdlRequest.GetResponse
                Using reader As New IO.StreamReader(wsdlResponse.GetResponseStream)
                    Return reader.ReadToEnd
                End Using
            End Using
        Catch erro As Exception
            ' Failures come back as text with an "ERRO" prefix rather than as an exception, so
            ' callers must check the returned string.
            Return "ERRO ao obter o WSDL: " + String.Join(" | ", DescreverErro(erro))
        End Try
    End Function

    ''' <summary>
    ''' Walks the chain from the outer exception to the inner ones and adds one "TypeName: message"
    ''' line for each. HTTP response details follow any WebException that carries one, and the
    ''' stored certificate refusal is added once at the end. For example, a WebException with an
    ''' HTTP response that wraps an IOException gives three lines before any refusal text.
    ''' </summary>
    Public Shared Function DescreverErro(ex As Exception) As List(Of String)
        Dim lista As New List(Of String)
        Do Until ex Is Nothing
            lista.Add(String.Format("{0}: {1}", ex.[GetType]().Name, ex.Message))
            Dim resposta = TryCast(TryCast(ex, System.Net.WebException)?.Response, System.Net.HttpWebResponse)
            If resposta IsNot Nothing Then
                lista.Add(DescreverResposta(resposta))
            End If
            ex = ex.InnerException
        Loop

        If Not String.IsNullOrEmpty(_certificadoRecusado) Then
            lista.Add(_certificadoRecusado)
        End If

        Return lista
    End Function

    ''' <summary>
    ''' The body is cut to 1500 characters plus "...". A read failure becomes a note, so a
    ''' description is always returned.
    ''' </summary>
    Private Shared Function DescreverResposta(resposta As Net.HttpWebResponse) As String
        Dim corpo As String
        Try
            Using reader As New IO.StreamReader(resposta.GetResponseStream)
                corpo = reader.ReadToEnd()
            End Using
            If corpo.Length > 1500 Then
                corpo = corpo.Substring(0, 1500) + "..."
            End If
        Catch ex As Exception
            corpo = String.Format("(nao foi possivel ler: {0})", ex.Message)
        End Try
        Dim headers = String.Join("; ", resposta.Headers.AllKeys.Select(Function(k) String.Format("{0}={1}", k, resposta.Headers(k))))
        Return String.Format("Resposta HTTP {0} {1} | {2} | Headers: {3} | Corpo: {4}",
                             CInt(resposta.StatusCode), resposta.StatusDescription, resposta.ResponseUri, headers, corpo)
    End Function

    ''' <summary>
    ''' The header is "Basic " plus the Base64 of the UTF-8 "user:password" text. Empty credentials
    ''' return Nothing, and callers then send no header.
    ''' </summary>
    Private Shared Function GetAutorizacao(usarAmbienteProducao As Boolean) As String
        Dim credenciais As String = If(usarAmbienteProducao, CREDENCIAIS_PRODUCAO, CREDENCIAIS_TESTES)
        If String.IsNullOrEmpty(credenciais) Then Return Nothing
        Return "Basic " + Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(credenciais))
    End Function

    ''' <summary>
    ''' The maximum quotas stop large replies being rejected by the default size limits.
    ''' </summary>
    Public Shared Function GetBinding() As BasicHttpsBinding
        Dim binding As New BasicHttpsBinding(BasicHttpsSecurityMode.Transport)
        binding.MaxReceivedMessageSize = Int32.MaxValue
        binding.ReaderQuotas.MaxStringContentLength = Int32.MaxValue
        binding.ReaderQuotas.MaxArrayLength = Int32.MaxValue
        Return binding
    End Function

    ''' <summary>
    ''' The delegate must call the same client whose InnerChannel is passed, because the scope and
    ''' its outgoing properties apply only to calls on that channel made inside it.
    ''' </summary>
    Public Shared Function Executar(Of TResultado)(canal As ServiceModel.IContextChannel, usarAmbienteProducao As Boolean, chamada As Func(Of TResultado)) As TResultado
        _certificadoRecusado = Nothing

        Using Scope As New ServiceModel.OperationContextScope(canal)
            Dim autorizacao = GetAutorizacao(usarAmbienteProducao)
            If autorizacao IsNot Nothing Then
                Dim request As New ServiceModel.Channels.HttpRequestMessageProperty()
                request.Headers(System.Net.HttpRequestHeader.Authorization) = autorizacao
                ' Setting the property by name replaces any HTTP request property already set in
                ' this scope.
                ServiceModel.OperationContext.Current.OutgoingMessageProperties(ServiceModel.Channels.HttpRequestMessageProperty.Name) = request
            End If

            Return chamada.Invoke()
        End Using
    End Function

    ''' <summary>
    ''' Closes a client's channel; a channel that faulted (or fails to close) is aborted instead.
    ''' Nothing is ignored.
    ''' </summary>
    Public Shared Sub Fechar(cliente As ServiceModel.ICommunicationObject)
        If cliente Is Nothing Then Return
        Try
            If cliente.State = ServiceModel.CommunicationState.Faulted Then
                cliente.Abort()
            ElseIf cliente.State <> ServiceModel.CommunicationState.Closed Then
                cliente.Close()
            End If
        Catch ex As Exception
            cliente.Abort()
        End Try
    End Sub

End Class
