' WCF client contract for the MISI upload service, with five operations that each send one request
' wrapper and receive a matching response wrapper named with a 1 suffix. It also defines
' UploadStatus, the status values serialized in that service's XML namespace.
Imports System
Imports System.ServiceModel
Imports System.Xml.Serialization

Namespace ISIS
	
	''' <summary>
	''' ConfigurationName is the name an endpoint in application configuration must use to bind to
	''' this contract.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
	 System.ServiceModel.ServiceContractAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services", ConfigurationName:="ISIS.UploadSoap")>  _
	Public Interface UploadSoap
		
		''' <summary>
		''' XmlSerializerFormat makes WCF use XmlSerializer rather than DataContractSerializer for
		''' these messages, and the ServiceKnownType entries let OutputMessage and InputMessage be
		''' serialized where a base type is declared; every operation in this contract carries the
		''' same three settings.
		''' </summary>
		<System.ServiceModel.OperationContractAttribute(Action:="urn:/schemas.edu.pt/misi/services/sendPrivadas", ReplyAction:="*"),  _
		 System.ServiceModel.XmlSerializerFormatAttribute(),  _
		 System.ServiceModel.ServiceKnownTypeAttribute(GetType(OutputMessage)),  _
		 System.ServiceModel.ServiceKnownTypeAttribute(GetType(InputMessage))>  _
		Function SendPrivadas(ByVal request As sendPrivadas) As sendPrivadas1
		
		<System.ServiceModel.OperationContractAttribute(Action:="urn:/schemas.edu.pt/misi/services/sendSase", ReplyAction:="*"),  _
		 System.ServiceModel.XmlSerializerFormatAttribute(),  _
		 System.ServiceModel.ServiceKnownTypeAttribute(GetType(OutputMessage)),  _
		 System.ServiceModel.ServiceKnownTypeAttribute(GetType(InputMessage))>  _
		Function SendSase(ByVal request As sendSase) As sendSase1
		
		<System.ServiceModel.OperationContractAttribute(Action:="urn:/schemas.edu.pt/misi/services/sendAlunos", ReplyAction:="*"),  _
		 System.ServiceModel.XmlSerializerFormatAttribute(),  _
		 System.ServiceModel.ServiceKnownTypeAttribute(GetType(OutputMessage)),  _
		 System.ServiceModel.ServiceKnownTypeAttribute(GetType(InputMessage))>  _
		Function SendAlunos(ByVal request As sendAlunos) As sendAlunos1
		
		<System.ServiceModel.OperationContractAttribute(Action:="urn:/schemas.edu.pt/misi/services/sendReqPessoal", ReplyAction:="*"),  _
		 System.ServiceModel.XmlSerializerFormatAttribute(),  _
		 System.ServiceModel.ServiceKnownTypeAttribute(GetType(OutputMessage)),  _
		 System.ServiceModel.ServiceKnownTypeAttribute(GetType(InputMessage))>  _
		Function SendReqPessoal(ByVal request As sendReqPessoal) As sendReqPessoal1
		
		<System.ServiceModel.OperationContractAttribute(Action:="urn:/schemas.edu.pt/misi/services/sendReqFuncionamento", ReplyAction:="*"),  _
		 System.ServiceModel.XmlSerializerFormatAttribute(),  _
		 System.ServiceModel.ServiceKnownTypeAttribute(GetType(OutputMessage)),  _
		 System.ServiceModel.ServiceKnownTypeAttribute(GetType(InputMessage))>  _
		Function SendReqFuncionamento(ByVal request As sendReqFuncionamento) As sendReqFuncionamento1
	End Interface
	
	''' <summary>
	''' XmlSerializer writes these members by name, so renaming a member changes the XML exchanged
	''' with the service.
	''' </summary>
	<System.SerializableAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>  _
	Public Enum UploadStatus
		
		None = 0
		
		Success = 1
		
		[Error] = 2
	End Enum
	
End Namespace
