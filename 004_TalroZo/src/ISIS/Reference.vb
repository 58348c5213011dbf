' Defines SOAP message contracts for two service operations, all in the same services namespace.
' Each request class carries an authentication token in the message header and the operation's
' input in a body wrapped by an element named after the operation. The response class holds the
' result in a wrapper named after the operation plus "Response". Callers fill requests field by
' field or through the two-argument constructor.
#Region "V4.1.6.1"
Imports System.Xml.Serialization
Imports System.ServiceModel

Namespace ISIS
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="sendPrivadas", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=true)>  _
    Public Class sendPrivadas
        
        ''' <summary>
        ''' The token goes out as a SOAP header, outside the wrapped body, so it travels beside the
        ''' payload element.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute(Namespace:="urn:/schemas.edu.pt/misi/services")>  _
        Public authenticationToken As AuthenticationToken
        
        ''' <summary>
        ''' Order 0 puts this element first inside the wrapper. IsNullable means a Nothing value is
        ''' written as an element marked nil instead of being left out.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="urn:/schemas.edu.pt/misi/services", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public privadas As PrivadasInput
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The arguments are stored without any checks, so either one may be Nothing.
        ''' </summary>
        Public Sub New(ByVal authenticationToken As AuthenticationToken, ByVal privadas As PrivadasInput)
            MyBase.New
            Me.authenticationToken = authenticationToken
            Me.privadas = privadas
        End Sub
    End Class
    
    ''' <summary>
    ''' This class's name differs from its wrapper name, and only the wrapper name appears in the
    ''' response XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="sendPrivadasResponse", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=true)>  _
    Public Class sendPrivadas1
        
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="urn:/schemas.edu.pt/misi/services", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public sendPrivadasResult As PrivadasOutput
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal sendPrivadasResult As PrivadasOutput)
            MyBase.New
            Me.sendPrivadasResult = sendPrivadasResult
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="sendSase", WrapperNamespace:="urn:/schemas.edu.pt/misi/services", IsWrapped:=true)>  _
    Public Class sendSase
        
        <System.ServiceModel.MessageHeaderAttribute(Namespace:="urn:/schemas.edu.pt/misi/services")>  _
        Public authenticationToken As AuthenticationToken
        
        ''' <summary>
        ''' Serialized the same way as the input in the first request: first element in the wrapper,
        ''' and written as nil when Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="urn:/schemas.edu.pt/misi/services", Order:=0), System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public sase As SaseInput
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal authenticationToken As AuthenticationToken, ByVal sase As SaseInput)
            MyBase.New
            Me.authenticationToken = authenticationToken
            Me.sase = sase
        End Sub
    End Class
End Namespace
#End Region
