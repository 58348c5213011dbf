' WCF client contract for the cloud student transfer service. Every operation takes one request
' wrapper and returns one response wrapper of the same name, both from this namespace. Operations
' cover fetching students for the calling school, listing their file names, fetching by file name,
' sending a student for export, moving a student between import states, deleting a student and
' loading school lists.
Option Strict On
Option Explicit On

Imports System
Imports System.CodeDom.Compiler
Imports System.ServiceModel


Namespace MilaLiaWS.TransferenciaNaNuvem
	
	
	''' <summary>
	''' No Namespace is given in ServiceContract, so the contract uses the WCF default;
	''' ConfigurationName is what the endpoint in configuration must reference.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
	<System.ServiceModel.ServiceContractAttribute(ConfigurationName:="MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap")>  _
	Public Interface InovarWebServiceSoap
		
		''' <summary>
		''' This call and GetStudentToCallingSchoolAlreadyImported have the same shape and differ
		''' only in operation, so each Action must stay paired with its own method.
		''' </summary>
		<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetStudentToCallingSchool", ReplyAction:="*")>  _
		Function GetStudentToCallingSchool(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolResponse
		
		''' <summary>
		''' Lists file names; GetStudentByFileName and GetStudentAlreadyImportedByFileName then
		''' fetch one student per name from the pending and imported lists respectively.
		''' </summary>
		<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetListOfStudentFileNamesToCallingSchool", ReplyAction:="*")>  _
		Function GetListOfStudentFileNamesToCallingSchool(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolResponse
		
		<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetListOfStudentFileNamesToCallingSchoolAlreadyImported", ReplyAction:="*")>  _
		Function GetListOfStudentFileNamesToCallingSchoolAlreadyImported(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolAlreadyImportedRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolAlreadyImportedResponse
		
		<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetStudentByFileName", ReplyAction:="*")>  _
		Function GetStudentByFileName(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentByFileNameRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentByFileNameResponse
		
		<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetStudentAlreadyImportedByFileName", ReplyAction:="*")>  _
		Function GetStudentAlreadyImportedByFileName(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentAlreadyImportedByFileNameRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentAlreadyImportedByFileNameResponse
		
		<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetStudentToCallingSchoolAlreadyImported", ReplyAction:="*")>  _
		Function GetStudentToCallingSchoolAlreadyImported(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolAlreadyImportedRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolAlreadyImportedResponse
		
		''' <summary>
		''' The only send operation here; the others read, move or delete students already on the
		''' service.
		''' </summary>
		<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SendStudentToExport", ReplyAction:="*")>  _
		Function SendStudentToExport(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.SendStudentToExportRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.SendStudentToExportResponse
		
		''' <summary>
		''' MoveStudentToImportedState and MoveStudentToImportState differ by one letter in name and
		''' Action; swapping them would move a student to the other state.
		''' </summary>
		<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/MoveStudentToImportedState", ReplyAction:="*")>  _
		Function MoveStudentToImportedState(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportedStateRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportedStateResponse
		
		<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/MoveStudentToImportState", ReplyAction:="*")>  _
		Function MoveStudentToImportState(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportStateRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportStateResponse
		
		<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/DeleteStudent", ReplyAction:="*")>  _
		Function DeleteStudent(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.DeleteStudentRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.DeleteStudentResponse
		
		''' <summary>
		''' Three school loaders share one shape; ITransferenciaAluno exposes their results as the
		''' DTOSchool type from this namespace.
		''' </summary>
		<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/LoadSchoolsInovar", ReplyAction:="*")>  _
		Function LoadSchoolsInovar(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarResponse
		
		<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/LoadSchoolsInovarNew", ReplyAction:="*")>  _
		Function LoadSchoolsInovarNew(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarNewRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarNewResponse
		
		<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/LoadAllSchools", ReplyAction:="*")>  _
		Function LoadAllSchools(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadAllSchoolsRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadAllSchoolsResponse
		
	End Interface
	
End Namespace
