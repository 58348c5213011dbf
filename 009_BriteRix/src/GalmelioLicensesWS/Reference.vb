' Client-side WCF proxy for one SOAP operation, GetLicenseData, on a remote licensing service. The
' caller passes four values to the plain overload on LicensesSoapClient, which packs them into a
' GetLicenseDataRequestBody and wraps that in a GetLicenseDataRequest message. The message goes
' through the client's channel, and the overload returns the single string from the
' GetLicenseDataResponseBody. Request and response each have an outer message-contract class
' holding a data-contract body, and the Order values fix the XML element sequence. The endpoint
' comes either from the application's configuration or from the binding and address given to the
' constructor.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.ServiceModel

Namespace GalmelioLicensesWS
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetLicenseDataRequest
        
        ''' <summary>
        ''' With IsWrapped set to false, this member's element, named after the operation, sits
        ''' directly inside the SOAP body with no extra wrapper element around it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetLicenseData", Namespace:="http://licensing.example/", Order:=0)>  _
        Public Body As GetLicenseDataRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetLicenseDataRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://licensing.example/")>  _
    Public Class GetLicenseDataRequestBody
        
        ''' <summary>
        ''' The Order values 0 to 3 fix the element order on the wire. appItem and majorVersion are
        ''' Integers without EmitDefaultValue, so they are always sent, even when their value is 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public appItem As Integer
        
        ''' <summary>
        ''' EmitDefaultValue false means a Nothing printName or nif is left out of the message
        ''' rather than sent as a nil element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public printName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public nif As String
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public majorVersion As Integer
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal appItem As Integer, ByVal printName As String, ByVal nif As String, ByVal majorVersion As Integer)
            MyBase.New
            Me.appItem = appItem
            Me.printName = printName
            Me.nif = nif
            Me.majorVersion = majorVersion
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class GetLicenseDataResponse
        
        ''' <summary>
        ''' Deserialization looks for a body element with this name and namespace, so the name must
        ''' match the one the service replies with.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetLicenseDataResponse", Namespace:="http://licensing.example/", Order:=0)>  _
        Public Body As GetLicenseDataResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As GetLicenseDataResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://licensing.example/")>  _
    Public Class GetLicenseDataResponseBody
        
        ''' <summary>
        ''' When the reply leaves this element out, GetLicenseDataResult stays Nothing, and the
        ''' plain GetLicenseData overload returns that Nothing unchanged.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public GetLicenseDataResult As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetLicenseDataResult As String)
            MyBase.New
            Me.GetLicenseDataResult = GetLicenseDataResult
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class LicensesSoapClient
        Inherits System.ServiceModel.ClientBase(Of BriteRix.GalmelioLicensesWS.LicensesSoap)
        Implements BriteRix.GalmelioLicensesWS.LicensesSoap
        
        ''' <summary>
        ''' Relies on ClientBase to read this contract's endpoint from the application
        ''' configuration.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Takes the binding and address in code, so this constructor needs no configuration entry.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetLicenseData(ByVal request As BriteRix.GalmelioLicensesWS.GetLicenseDataRequest) As BriteRix.GalmelioLicensesWS.GetLicenseDataResponse Implements BriteRix.GalmelioLicensesWS.LicensesSoap.GetLicenseData
            ' ClientBase opens the channel on first use. The call is synchronous request-reply and
            ' blocks until the response message arrives or the call fails.
            Return MyBase.Channel.GetLicenseData(request)
        End Function
        
        ''' <summary>
        ''' Convenience overload that hides the message-contract types and takes the four body
        ''' fields directly.
        ''' </summary>
        Public Function GetLicenseData(ByVal appItem As Integer, ByVal printName As String, ByVal nif As String, ByVal majorVersion As Integer) As String
            Dim inValue As BriteRix.GalmelioLicensesWS.GetLicenseDataRequest = New BriteRix.GalmelioLicensesWS.GetLicenseDataRequest()
            inValue.Body = New BriteRix.GalmelioLicensesWS.GetLicenseDataRequestBody()
            inValue.Body.appItem = appItem
            inValue.Body.printName = printName
            inValue.Body.nif = nif
            inValue.Body.majorVersion = majorVersion
            ' Casting Me to the contract interface sends the call through the Implements method
            ' above, so every call follows the same channel path as the message-contract overload.
            Dim retVal As BriteRix.GalmelioLicensesWS.GetLicenseDataResponse = CType(Me,BriteRix.GalmelioLicensesWS.LicensesSoap).GetLicenseData(inValue)
            ' Reads Body without checking it, so the reply is expected to carry the
            ' GetLicenseDataResponse element.
            Return retVal.Body.GetLicenseDataResult
        End Function
    End Class
End Namespace
