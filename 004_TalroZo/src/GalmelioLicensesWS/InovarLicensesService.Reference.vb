' WCF client contract for the licence service, exposing one operation that fetches licence data
' from a request object. Option Strict On forbids implicit narrowing conversions in this file.
Option Strict On
Option Explicit On

Imports System
Imports System.CodeDom.Compiler
Imports System.ServiceModel
Imports System.Threading.Tasks


Namespace GalmelioLicensesWS
	
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
	<System.ServiceModel.ServiceContractAttribute([Namespace]:="http://www.licencas.example/", ConfigurationName:="InovarLicensesWS.licensesSoap")>  _
	Public Interface licensesSoap
		
		''' <summary>
		''' ReplyAction "*" lets the client accept a reply with any action header.
		''' </summary>
		<System.ServiceModel.OperationContractAttribute(Action:="http://www.licencas.example/GetLicenseData", ReplyAction:="*")>  _
		Function GetLicenseData(ByVal request As GetLicenseDataRequest) As GetLicenseDataResponse
		
		''' <summary>
		''' Shares the Action of GetLicenseData; WCF treats a Task-returning method named with the
		''' Async suffix as the asynchronous form of the same operation.
		''' </summary>
		<System.ServiceModel.OperationContractAttribute(Action:="http://www.licencas.example/GetLicenseData", ReplyAction:="*")>  _
		Function GetLicenseDataAsync(ByVal request As GetLicenseDataRequest) As System.Threading.Tasks.Task(Of GetLicenseDataResponse)
		
	End Interface
	
End Namespace
