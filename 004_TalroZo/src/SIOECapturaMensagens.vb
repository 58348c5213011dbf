' Records the text of the SOAP request and reply for a WCF client endpoint. ApplyClientBehavior
' registers the instance as a message inspector. BeforeSendRequest then stores a masked copy of
' each outgoing request, and AfterReceiveReply stores each reply. Both properties hold only the
' latest exchange, so each call overwrites them, and Limpa resets them to Nothing.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports System.ServiceModel.Dispatcher
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' Captura as mensagens SOAP trocadas com o SIOE, mascarando os dados de autenticação (ClientKey)
''' do pedido.
''' </summary>
Public Class SIOECapturaMensagens
    Implements IEndpointBehavior, IClientMessageInspector

    Public Property UltimoPedido As String

    Public Property UltimaResposta As String

    Public Sub Limpa()
        UltimoPedido = Nothing
        UltimaResposta = Nothing
    End Sub

    ''' <summary>
    ''' Substitui o conteúdo do elemento ClientKey por asteriscos, para não expor o código de acesso
    ''' ao SIOE.
    ''' </summary>
    Public Shared Function MascaraClientKey(xml As String) As String
        If xml Is Nothing Then Return Nothing

        ' The opening and closing tags are kept, with any namespace prefix and attributes, and
        ' only the text between them is replaced. For example, <a:ClientKey>abc</a:ClientKey>
        ' becomes <a:ClientKey>***</a:ClientKey>.
        Return Regex.Replace(xml, "(<(?:\w+:)?ClientKey\b[^>]*>)[^<]*(</(?:\w+:)?ClientKey>)", "$1***$2")
    End Function

    ''' <summary>
    ''' Copia a mensagem SOAP em memória e devolve a sua representação em XML.
    ''' </summary>
    Private Shared Function Copia(ByRef mensagem As Message) As String
        Dim b As MessageBuffer = mensagem.CreateBufferedCopy(Int32.MaxValue)

        ' Buffering consumes the original message, so the caller's ByRef reference is replaced
        ' with a fresh copy for WCF to send or read.
        mensagem = b.CreateMessage()

        Dim s As New StringBuilder
        Using x As XmlWriter = XmlWriter.Create(s, New XmlWriterSettings With {.Indent = True,
                                                                               .OmitXmlDeclaration = True})
            ' This writes a second message from the buffer, so the one handed back at the previous
            ' step stays unread.
            b.CreateMessage.WriteMessage(x)
        End Using

        Return s.ToString()
    End Function

    Public Function BeforeSendRequest(ByRef request As Message, channel As System.ServiceModel.IClientChannel) As Object Implements IClientMessageInspector.BeforeSendRequest
        UltimoPedido = SIOECapturaMensagens.MascaraClientKey(SIOECapturaMensagens.Copia(request))
        ' Nothing is returned because AfterReceiveReply uses no correlation state.
        Return Nothing
    End Function

    Public Sub AfterReceiveReply(ByRef reply As Message, correlationState As Object) Implements IClientMessageInspector.AfterReceiveReply
        ' The reply is stored without masking.
        UltimaResposta = SIOECapturaMensagens.Copia(reply)
    End Sub

    Public Sub ApplyClientBehavior(endpoint As ServiceEndpoint, clientRuntime As ClientRuntime) Implements IEndpointBehavior.ApplyClientBehavior
        clientRuntime.ClientMessageInspectors.Add(Me)
    End Sub

    Public Sub AddBindingParameters(endpoint As System.ServiceModel.Description.ServiceEndpoint, bindingParameters As System.ServiceModel.Channels.BindingParameterCollection) Implements IEndpointBehavior.AddBindingParameters
    End Sub

    Public Sub ApplyDispatchBehavior(endpoint As System.ServiceModel.Description.ServiceEndpoint, endpointDispatcher As System.ServiceModel.Dispatcher.EndpointDispatcher) Implements IEndpointBehavior.ApplyDispatchBehavior
    End Sub

    Public Sub Validate(endpoint As System.ServiceModel.Description.ServiceEndpoint) Implements IEndpointBehavior.Validate
    End Sub

End Class
