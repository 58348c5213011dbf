' Upload statuses None 0, Success 1 and Error 2, serialized by name in the MISI services XML
' namespace.
Imports System
Imports System.ServiceModel
Imports System.Xml.Serialization



Namespace InovarSASEMISI
	
	<System.SerializableAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>  _
	Public Enum UploadStatus
		
		None = 0
		
		Success = 1
		
		[Error] = 2
	End Enum
	
End Namespace
