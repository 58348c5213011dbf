Option Strict On
Option Explicit On

Namespace ISIS

    ''' <summary>
    ''' The five uploads: each sends one zip (InputMessage.zipFile) and gets back a status and an
    ''' errorDetail (OutputMessage); the service tells them apart by the operation.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>
    Public Class PrivadasInput
        Inherits InputMessage
    End Class

    ''' <summary>
    ''' Like PrivadasInput, SaseInput adds no members; only its type name and the XML namespace set
    ''' here tell it apart from InputMessage when the serializer writes it.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>
    Public Class SaseInput
        Inherits InputMessage
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>
    Public Class AlunosInput
        Inherits InputMessage
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>
    Public Class ReqPessoalInput
        Inherits InputMessage
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>
    Public Class ReqFuncionamentoInput
        Inherits InputMessage
    End Class

    ''' <summary>
    ''' The output types mirror the inputs one for one, so each carries only the status and
    ''' errorDetail it inherits from OutputMessage.
    ''' </summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>
    Public Class PrivadasOutput
        Inherits OutputMessage
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>
    Public Class SaseOutput
        Inherits OutputMessage
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>
    Public Class AlunosOutput
        Inherits OutputMessage
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>
    Public Class ReqPessoalOutput
        Inherits OutputMessage
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>
    Public Class ReqFuncionamentoOutput
        Inherits OutputMessage
    End Class

    ''' <summary>
    ''' The client of UploadSoap: its endpoint (address and binding) comes from the program's
    ''' config under the contract name "ISIS.UploadSoap".
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    Public Class UploadSoapClient
        Inherits System.ServiceModel.ClientBase(Of UploadSoap)
        Implements UploadSoap

        ''' <summary>
        ''' With no name given, ClientBase looks in config for the one endpoint whose contract is
        ''' "ISIS.UploadSoap", and throws if it finds none or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' This picks the endpoint element by its name attribute, which is needed when the config
        ''' declares several endpoints for this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Channel is built from the endpoint on first use, and the request goes through unchanged;
        ''' the call blocks until the reply comes, and a SOAP fault or transport failure comes back
        ''' as an exception, not as an OutputMessage status.
        ''' </summary>
        Public Function SendPrivadas(ByVal request As sendPrivadas) As sendPrivadas1 Implements UploadSoap.SendPrivadas
            Return MyBase.Channel.SendPrivadas(request)
        End Function

        Public Function SendSase(ByVal request As sendSase) As sendSase1 Implements UploadSoap.SendSase
            Return MyBase.Channel.SendSase(request)
        End Function

        ''' <summary>
        ''' The same pass-through as SendPrivadas, so any check of status or errorDetail is left to
        ''' the caller.
        ''' </summary>
        Public Function SendAlunos(ByVal request As sendAlunos) As sendAlunos1 Implements UploadSoap.SendAlunos
            Return MyBase.Channel.SendAlunos(request)
        End Function

        Public Function SendReqPessoal(ByVal request As sendReqPessoal) As sendReqPessoal1 Implements UploadSoap.SendReqPessoal
            Return MyBase.Channel.SendReqPessoal(request)
        End Function

        ''' <summary>
        ''' Like the other four operations, this holds no state of its own beyond the shared
        ''' channel, so one client can send several uploads one after another.
        ''' </summary>
        Public Function SendReqFuncionamento(ByVal request As sendReqFuncionamento) As sendReqFuncionamento1 Implements UploadSoap.SendReqFuncionamento
            Return MyBase.Channel.SendReqFuncionamento(request)
        End Function
    End Class

End Namespace
