' Calls a SOAP licensing service through WCF and returns license data for an application item,
' print name, tax identifier and major version. GetLicenseDataRequestBody carries those four
' values. licensesSoapClient places a body inside a GetLicenseDataRequest wrapper and sends it
' over the channel that ClientBase builds, either from endpoint configuration or from an explicit
' binding and address. The loose-argument overloads call through the licensesSoap interface
' member, which forwards to the channel, so both paths send the same message.
Namespace GalmelioLicensesWS
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute(Namespace:="http://www.schoolsuite.example/")>  _
    Public Class GetLicenseDataRequestBody
        
        ''' <summary>
        ''' The Order values fix the element sequence in the serialized body as appItem, printName,
        ''' nif, majorVersion; changing them changes the message the service receives.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public appItem As Integer
        
        ''' <summary>
        ''' With EmitDefaultValue false, a Nothing string is left out of the message rather than
        ''' written as an empty element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public printName As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public nif As String
        
        ''' <summary>
        ''' The integers keep the default EmitDefaultValue, so a zero version is still written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public majorVersion As Integer
        
        ''' <summary>
        ''' A body built with this constructor has both integers at zero and both strings Nothing,
        ''' so only appItem and majorVersion would be serialized.
        ''' </summary>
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
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class licensesSoapClient
        Inherits System.ServiceModel.ClientBase(Of TalroZo.GalmelioLicensesWS.licensesSoap)
        Implements TalroZo.GalmelioLicensesWS.licensesSoap
        
        ''' <summary>
        ''' With no arguments, ClientBase takes the licensesSoap endpoint from application
        ''' configuration. The other overloads name a configuration entry, replace its address, or
        ''' bypass configuration with a binding.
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
        
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetLicenseData(ByVal request As TalroZo.GalmelioLicensesWS.GetLicenseDataRequest) As TalroZo.GalmelioLicensesWS.GetLicenseDataResponse Implements TalroZo.GalmelioLicensesWS.licensesSoap.GetLicenseData
            Return MyBase.Channel.GetLicenseData(request)
        End Function
        
        Public Function GetLicenseData(ByVal appItem As Integer, ByVal printName As String, ByVal nif As String, ByVal majorVersion As Integer) As String
            ' The loose arguments are copied into a fresh body. For example, appItem 3, nif
            ' Nothing and majorVersion 2 serialize as appItem 3 and majorVersion 2, with nif
            ' absent.
            Dim inValue As TalroZo.GalmelioLicensesWS.GetLicenseDataRequest = New TalroZo.GalmelioLicensesWS.GetLicenseDataRequest()
            inValue.Body = New TalroZo.GalmelioLicensesWS.GetLicenseDataRequestBody()
            inValue.Body.appItem = appItem
            inValue.Body.printName = printName
            inValue.Body.nif = nif
            inValue.Body.majorVersion = majorVersion
            Dim retVal As TalroZo.GalmelioLicensesWS.GetLicenseDataResponse = CType(Me,TalroZo.GalmelioLicensesWS.licensesSoap).GetLicenseData(inValue)
            ' Only the result string is returned; the rest of the response wrapper is discarded.
            Return retVal.Body.GetLicenseDataResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetLicenseDataAsync(ByVal request As TalroZo.GalmelioLicensesWS.GetLicenseDataRequest) As System.Threading.Tasks.Task(Of TalroZo.GalmelioLicensesWS.GetLicenseDataResponse) Implements TalroZo.GalmelioLicensesWS.licensesSoap.GetLicenseDataAsync
            Return MyBase.Channel.GetLicenseDataAsync(request)
        End Function
        
        Public Function GetLicenseDataAsync(ByVal appItem As Integer, ByVal printName As String, ByVal nif As String, ByVal majorVersion As Integer) As System.Threading.Tasks.Task(Of TalroZo.GalmelioLicensesWS.GetLicenseDataResponse)
            ' Unlike the synchronous overload, this returns a task of the whole response, so
            ' callers read Body.GetLicenseDataResult themselves after awaiting.
            Dim inValue As TalroZo.GalmelioLicensesWS.GetLicenseDataRequest = New TalroZo.GalmelioLicensesWS.GetLicenseDataRequest()
            inValue.Body = New TalroZo.GalmelioLicensesWS.GetLicenseDataRequestBody()
            inValue.Body.appItem = appItem
            inValue.Body.printName = printName
            inValue.Body.nif = nif
            inValue.Body.majorVersion = majorVersion
            ' The call starts when this returns, and awaiting the task yields the reply or raises
            ' the communication error.
            Return CType(Me,TalroZo.GalmelioLicensesWS.licensesSoap).GetLicenseDataAsync(inValue)
        End Function
    End Class
End Namespace
