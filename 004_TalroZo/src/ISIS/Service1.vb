' Defines the SOAP message contracts for four service operations (sendSase, sendAlunos,
' sendReqPessoal, sendReqFuncionamento). Each request class puts an authentication token in a
' message header and its input object in the wrapped body, while each class whose name ends in 1
' wraps that operation's result object as the response body. Every header and body member uses one
' shared namespace. The parameterless constructors let the serializer create an empty message and
' fill its public fields, and the other constructors let callers build a complete message in one
' call.
Imports InovarDal
Namespace ISIS
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ServiceModel.MessageContractAttribute(WrapperName:="sendSaseResponse", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)>
Partial Public Class sendSase1
    Inherits Object

    ''' <summary>
    ''' With IsNullable set, a result of Nothing is written as an explicit nil element instead of
    ''' being left out, when the XmlSerializer handles this contract.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0),
     System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public sendSaseResult As SaseOutput

    ''' <summary>
    ''' The serializer needs this empty constructor to create the message before it assigns the
    ''' field.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds a response that is ready to send. The argument is stored as given, with no check for
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal sendSaseResult As SaseOutput)
        MyBase.New()
        Me.sendSaseResult = sendSaseResult
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ServiceModel.MessageContractAttribute(WrapperName:="sendAlunos", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)>
Partial Public Class sendAlunos
    Inherits Object

    ''' <summary>
    ''' As a header member, the token travels outside the sendAlunos body wrapper, so a service can
    ''' read it without reading the body.
    ''' </summary>
    <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>
    Public authenticationToken As AuthenticationToken

    ''' <summary>
    ''' This is the only body member, so Order 0 puts it first in the wrapper element.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0),
     System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public alunos As AlunosInput

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The token comes first and the payload second. Both are stored as given, so either may be
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal authenticationToken As AuthenticationToken, ByVal alunos As AlunosInput)
        MyBase.New()
        Me.authenticationToken = authenticationToken
        Me.alunos = alunos
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ServiceModel.MessageContractAttribute(WrapperName:="sendAlunosResponse", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)>
Partial Public Class sendAlunos1
    Inherits Object

    ''' <summary>
    ''' The wire name comes from WrapperName (sendAlunosResponse), not from the class name, so
    ''' renaming sendAlunos1 leaves the XML unchanged.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0),
     System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public sendAlunosResult As AlunosOutput

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal sendAlunosResult As AlunosOutput)
        MyBase.New()
        Me.sendAlunosResult = sendAlunosResult
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ServiceModel.MessageContractAttribute(WrapperName:="sendReqPessoal", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)>
Partial Public Class sendReqPessoal
    Inherits Object

    ''' <summary>
    ''' This header has the same layout as the one in sendAlunos, so each request carries its token
    ''' the same way.
    ''' </summary>
    <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>
    Public authenticationToken As AuthenticationToken

    ''' <summary>
    ''' This field holds the request payload as the single body member of the sendReqPessoal
    ''' wrapper.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0),
     System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public reqPessoal As ReqPessoalInput

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Sets the header token and the body payload together, so a request is ready to send.
    ''' </summary>
    Public Sub New(ByVal authenticationToken As AuthenticationToken, ByVal reqPessoal As ReqPessoalInput)
        MyBase.New()
        Me.authenticationToken = authenticationToken
        Me.reqPessoal = reqPessoal

    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ServiceModel.MessageContractAttribute(WrapperName:="sendReqPessoalResponse", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)>
Partial Public Class sendReqPessoal1
    Inherits Object

    ''' <summary>
    ''' This field is the single body member of the sendReqPessoalResponse wrapper. A nil element
    ''' here deserializes to Nothing.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0),
     System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public sendReqPessoalResult As ReqPessoalOutput

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal sendReqPessoalResult As ReqPessoalOutput)
        MyBase.New()
        Me.sendReqPessoalResult = sendReqPessoalResult
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ServiceModel.MessageContractAttribute(WrapperName:="sendReqFuncionamento", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)>
Partial Public Class sendReqFuncionamento
    Inherits Object

    ''' <summary>
    ''' This header carries the token for sendReqFuncionamento in the same namespace as the other
    ''' operations.
    ''' </summary>
    <System.ServiceModel.MessageHeaderAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>
    Public authenticationToken As AuthenticationToken

    ''' <summary>
    ''' This field is the payload of the sendReqFuncionamento body. Its element name comes from the
    ''' field name.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0),
     System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public reqFuncionamento As ReqFuncionamentoInput

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Both values are kept as given. Nothing here validates the token or the payload.
    ''' </summary>
    Public Sub New(ByVal authenticationToken As AuthenticationToken, ByVal reqFuncionamento As ReqFuncionamentoInput)
        MyBase.New()
        Me.authenticationToken = authenticationToken
        Me.reqFuncionamento = reqFuncionamento

    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),
System.Diagnostics.DebuggerStepThroughAttribute(),
System.ServiceModel.MessageContractAttribute(WrapperName:="sendReqFuncionamentoResponse", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=True)>
Partial Public Class sendReqFuncionamento1
    Inherits Object

    ''' <summary>
    ''' This field holds the value returned by the operation, wrapped in
    ''' sendReqFuncionamentoResponse.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", Order:=0),
     System.Xml.Serialization.XmlElementAttribute(IsNullable:=True)>
    Public sendReqFuncionamentoResult As ReqFuncionamentoOutput

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Wraps an existing result object for sending back to the caller.
    ''' </summary>
    Public Sub New(ByVal sendReqFuncionamentoResult As ReqFuncionamentoOutput)
        MyBase.New()
        Me.sendReqFuncionamentoResult = sendReqFuncionamentoResult
    End Sub
End Class

End Namespace
