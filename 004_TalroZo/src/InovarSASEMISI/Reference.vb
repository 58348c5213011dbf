' Declares XML-serializable message types for a SOAP service and a WCF client for a remote service
' whose operations look up, send, move and delete student records and load lists of schools.
' AuthenticationToken carries a user ID and password hash. The abstract InputMessage and
' OutputMessage bases carry a zip payload and an upload status for the derived types listed in
' their XmlInclude attributes. Every setter in these three types stores its value and then raises
' PropertyChanged. InovarWebServiceSoapClient gives each operation two forms: a message-level
' method that passes a request object straight to the WCF channel, and a parameter-level wrapper
' that builds that request, calls through the contract interface and unwraps the response body.
Option Strict On
Option Explicit On


Namespace ISIS
    
    ''' <summary>
    ''' Credential pair serialized by XmlSerializer in the service's XML namespace; the Order values
    ''' on its elements fix the wire sequence as userID first, then passwordHash, and XmlSerializer
    ''' requires that once one element member carries Order, every element member of the type does
    ''' too.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>  _
    Public Class AuthenticationToken
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing store for userID; written only through the property so that every change raises
        ''' PropertyChanged.
        ''' </summary>
        Private userIDField As String
        
        ''' <summary>
        ''' Holds the hash exactly as the caller sets it; nothing here computes or checks it.
        ''' </summary>
        Private passwordHashField As String
        
        ''' <summary>
        ''' Receives any XML attributes on the element that map to no member during deserialization,
        ''' and writes them back out when the object is serialized again.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=0)>  _
        Public Property userID() As String
            Get
                Return Me.userIDField
            End Get
            Set
                ' The value is stored before the event fires, so handlers that read userID see the
                ' new value; there is no equality check, so assigning the same value again still
                ' raises the event.
                Me.userIDField = value
                Me.RaisePropertyChanged("userID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=1)>  _
        Public Property passwordHash() As String
            Get
                Return Me.passwordHashField
            End Get
            Set
                ' Because IsNullable is true, a Nothing value is written as an element marked nil
                ' rather than being left out of the XML.
                Me.passwordHashField = value
                Me.RaisePropertyChanged("passwordHash")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                ' Replaces the array reference as a whole; changing elements inside the existing
                ' array raises no event.
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
        
        ''' <summary>
        ''' Declared per class rather than inherited, so OutputMessage and InputMessage each carry
        ''' their own copy of the same pattern.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so derived message types can raise the event for their own properties; the
        ''' name passed must match the property name exactly, or binding code listening for that
        ''' name will not react.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so setters are harmless on
            ' objects nobody observes.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ReqFuncionamentoOutput)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ReqPessoalOutput)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AlunosOutput)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SaseOutput)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PrivadasOutput)),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>  _
    Public MustInherit Class OutputMessage
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the result status shared by every output type; the XmlInclude list on
        ''' OutputMessage lets XmlSerializer read and write the derived types through this abstract
        ''' base, so a new derived output type must be added to that list or serialization of it
        ''' through the base fails.
        ''' </summary>
        Private statusField As UploadStatus
        
        ''' <summary>
        ''' Not marked IsNullable, so a Nothing errorDetail is omitted from the XML instead of
        ''' written as a nil element; it is serialized after status because of Order 1.
        ''' </summary>
        Private errorDetailField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property status() As UploadStatus
            Get
                Return Me.statusField
            End Get
            Set
                ' Same store-then-notify order as the other setters; a handler sees the new status
                ' when it runs.
                Me.statusField = value
                Me.RaisePropertyChanged("status")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property errorDetail() As String
            Get
                Return Me.errorDetailField
            End Get
            Set
                Me.errorDetailField = value
                Me.RaisePropertyChanged("errorDetail")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9221.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ReqFuncionamentoInput)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ReqPessoalInput)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AlunosInput)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SaseInput)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PrivadasInput)),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:/schemas.edu.pt/misi/services")>  _
    Public MustInherit Class InputMessage
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Raw bytes of the zip payload shared by all input types; the base64Binary data type makes
        ''' XmlSerializer write the bytes as base64 text, so 3 bytes become 4 characters and a
        ''' 300-byte file becomes 400 characters on the wire.
        ''' </summary>
        Private zipFileField() As Byte
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=true, Order:=0)>  _
        Public Property zipFile() As Byte()
            Get
                Return Me.zipFileField
            End Get
            Set
                ' Stores the caller's array reference directly; later changes to that array also
                ' change what gets serialized.
                Me.zipFileField = value
                Me.RaisePropertyChanged("zipFile")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same protected hook as in OutputMessage, letting the derived input types notify for
        ''' their own members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    
End Namespace

Namespace MilaLiaWS.TransferenciaNaNuvem
    
    ''' <summary>
    ''' WCF client proxy built on ClientBase; each operation appears as a message-contract method
    ''' that implements the interface and a plain-parameter overload for callers, and all calls are
    ''' synchronous, so they block until the service replies or the channel throws.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class InovarWebServiceSoapClient
        Inherits System.ServiceModel.ClientBase(Of TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap)
        Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap
        
        ''' <summary>
        ''' With no arguments, ClientBase looks in the application configuration for the single
        ''' client endpoint whose contract matches, and fails if it finds none or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a named client endpoint from configuration, which settles the choice when
        ''' several endpoints share the contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes binding settings from the named endpoint but replaces its address with the given
        ''' string, so one configuration entry can serve several servers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration file at all; the caller supplies both binding and address in
        ''' code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Advanced browsability hides the message-level form from default IntelliSense, so the
        ''' schoolID overload below is the one callers normally see; the interface maps to this
        ''' prefixed name through its Implements clause.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function MilaLiaWS_TransferenciaNaNuvem_InovarWebServiceSoap_GetStudentToCallingSchool(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolResponse Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap.GetStudentToCallingSchool
            ' Hands the request to the channel unchanged; faults and communication errors
            ' propagate to the caller because nothing catches them here.
            Return MyBase.Channel.GetStudentToCallingSchool(request)
        End Function
        
        ''' <summary>
        ''' Wraps the schoolID into a request and returns the array of DTOTransactions from the
        ''' response body.
        ''' </summary>
        Public Function GetStudentToCallingSchool(ByVal schoolID As String) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.DTOTransactions()
            Dim inValue As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolRequest = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolRequest()
            ' Body must be created before its fields are set; assigning schoolID to a Nothing body
            ' would throw NullReferenceException.
            inValue.Body = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolRequestBody()
            inValue.Body.schoolID = schoolID
            ' The cast to the contract interface routes the call to whatever member implements
            ' GetStudentToCallingSchool, here the prefixed method above, instead of resolving to
            ' this overload by name.
            Dim retVal As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolResponse = CType(Me, TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap).GetStudentToCallingSchool(inValue)
            ' Dereferences the response body without a check, so a response with no body throws
            ' NullReferenceException here rather than returning Nothing.
            Return retVal.Body.GetStudentToCallingSchoolResult
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function MilaLiaWS_TransferenciaNaNuvem_InovarWebServiceSoap_GetListOfStudentFileNamesToCallingSchool(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolResponse Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap.GetListOfStudentFileNamesToCallingSchool
            Return MyBase.Channel.GetListOfStudentFileNamesToCallingSchool(request)
        End Function
        
        ''' <summary>
        ''' Same build, call, unwrap sequence as GetStudentToCallingSchool, but the result is an
        ''' ArrayOfString of file names instead of transaction objects.
        ''' </summary>
        Public Function GetListOfStudentFileNamesToCallingSchool(ByVal schoolID As String) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.ArrayOfString
            Dim inValue As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolRequest = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolRequest()
            inValue.Body = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolRequestBody()
            inValue.Body.schoolID = schoolID
            Dim retVal As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolResponse = CType(Me, TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap).GetListOfStudentFileNamesToCallingSchool(inValue)
            Return retVal.Body.GetListOfStudentFileNamesToCallingSchoolResult
        End Function
        
        ''' <summary>
        ''' Message-level form; unlike the first two operations it keeps the plain operation name,
        ''' so the overload below shares that name and overload resolution picks between them by
        ''' argument types.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetListOfStudentFileNamesToCallingSchoolAlreadyImported(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolAlreadyImportedRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolAlreadyImportedResponse Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap.GetListOfStudentFileNamesToCallingSchoolAlreadyImported
            Return MyBase.Channel.GetListOfStudentFileNamesToCallingSchoolAlreadyImported(request)
        End Function
        
        ''' <summary>
        ''' Both date arguments are passed to the service as the strings given, with no parsing or
        ''' format check on this side, so the format the service expects must be produced by the
        ''' caller.
        ''' </summary>
        Public Function GetListOfStudentFileNamesToCallingSchoolAlreadyImported(ByVal schoolID As String, ByVal hojeYYYYmmDD As String, ByVal termoYYYYmmDD As String) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.ArrayOfString
            Dim inValue As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolAlreadyImportedRequest = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolAlreadyImportedRequest()
            inValue.Body = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolAlreadyImportedRequestBody()
            inValue.Body.schoolID = schoolID
            ' Fields can be assigned in any order; only the Body must exist before any of them is
            ' set.
            inValue.Body.hojeYYYYmmDD = hojeYYYYmmDD
            inValue.Body.termoYYYYmmDD = termoYYYYmmDD
            Dim retVal As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetListOfStudentFileNamesToCallingSchoolAlreadyImportedResponse = CType(Me, TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap).GetListOfStudentFileNamesToCallingSchoolAlreadyImported(inValue)
            Return retVal.Body.GetListOfStudentFileNamesToCallingSchoolAlreadyImportedResult
        End Function
        
        ''' <summary>
        ''' Message-level lookup of a single student record by file name within a school.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetStudentByFileName(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentByFileNameRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentByFileNameResponse Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap.GetStudentByFileName
            Return MyBase.Channel.GetStudentByFileName(request)
        End Function
        
        ''' <summary>
        ''' Pairs naturally with GetListOfStudentFileNamesToCallingSchool: a name returned there can
        ''' be passed here with the same schoolID; for example, schoolID "123" with fileName "a.xml"
        ''' sends a body carrying both values and returns the one DTOTransactions in the response.
        ''' </summary>
        Public Function GetStudentByFileName(ByVal schoolID As String, ByVal fileName As String) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.DTOTransactions
            Dim inValue As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentByFileNameRequest = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentByFileNameRequest()
            inValue.Body = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentByFileNameRequestBody()
            inValue.Body.schoolID = schoolID
            inValue.Body.fileName = fileName
            Dim retVal As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentByFileNameResponse = CType(Me, TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap).GetStudentByFileName(inValue)
            ' Returns a single object rather than an array; what it is when no file matches
            ' depends on the service response.
            Return retVal.Body.GetStudentByFileNameResult
        End Function
        
        ''' <summary>
        ''' Counterpart of GetStudentByFileName for the already-imported operation, forwarded to the
        ''' channel unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function GetStudentAlreadyImportedByFileName(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentAlreadyImportedByFileNameRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentAlreadyImportedByFileNameResponse Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap.GetStudentAlreadyImportedByFileName
            Return MyBase.Channel.GetStudentAlreadyImportedByFileName(request)
        End Function
        
        ''' <summary>
        ''' Same shape as GetStudentByFileName but calls GetStudentAlreadyImportedByFileName, so a
        ''' file name from the already-imported list fits here.
        ''' </summary>
        Public Function GetStudentAlreadyImportedByFileName(ByVal schoolID As String, ByVal fileName As String) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.DTOTransactions
            Dim inValue As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentAlreadyImportedByFileNameRequest = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentAlreadyImportedByFileNameRequest()
            inValue.Body = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentAlreadyImportedByFileNameRequestBody()
            inValue.Body.schoolID = schoolID
            inValue.Body.fileName = fileName
            Dim retVal As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentAlreadyImportedByFileNameResponse = CType(Me, TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap).GetStudentAlreadyImportedByFileName(inValue)
            Return retVal.Body.GetStudentAlreadyImportedByFileNameResult
        End Function
        
        ''' <summary>
        ''' Prefixed message-level form, mapped to the interface by Implements like the other
        ''' prefixed methods.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function MilaLiaWS_TransferenciaNaNuvem_InovarWebServiceSoap_GetStudentToCallingSchoolAlreadyImported(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolAlreadyImportedRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolAlreadyImportedResponse Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap.GetStudentToCallingSchoolAlreadyImported
            Return MyBase.Channel.GetStudentToCallingSchoolAlreadyImported(request)
        End Function
        
        ''' <summary>
        ''' Returns the already-imported counterpart of GetStudentToCallingSchool, again as an array
        ''' of DTOTransactions.
        ''' </summary>
        Public Function GetStudentToCallingSchoolAlreadyImported(ByVal schoolID As String) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.DTOTransactions()
            Dim inValue As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolAlreadyImportedRequest = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolAlreadyImportedRequest()
            inValue.Body = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolAlreadyImportedRequestBody()
            inValue.Body.schoolID = schoolID
            Dim retVal As TalroZo.MilaLiaWS.TransferenciaNaNuvem.GetStudentToCallingSchoolAlreadyImportedResponse = CType(Me, TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap).GetStudentToCallingSchoolAlreadyImported(inValue)
            Return retVal.Body.GetStudentToCallingSchoolAlreadyImportedResult
        End Function
        
        ''' <summary>
        ''' Message-level send; the whole byte array is placed in the request body as given.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SendStudentToExport(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.SendStudentToExportRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.SendStudentToExportResponse Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap.SendStudentToExport
            Return MyBase.Channel.SendStudentToExport(request)
        End Function
        
        ''' <summary>
        ''' Sends a file with its process number and sender and receiver IDs; it is a Sub, so the
        ''' response object is received but nothing from it reaches the caller, and a service fault
        ''' still surfaces as an exception.
        ''' </summary>
        Public Sub SendStudentToExport(ByVal ficheiro() As Byte, ByVal process As Integer, ByVal senderID As String, ByVal receiverID As String)
            Dim inValue As TalroZo.MilaLiaWS.TransferenciaNaNuvem.SendStudentToExportRequest = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.SendStudentToExportRequest()
            inValue.Body = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.SendStudentToExportRequestBody()
            inValue.Body.ficheiro = ficheiro
            inValue.Body.process = process
            inValue.Body.senderID = senderID
            inValue.Body.receiverID = receiverID
            ' Calling through the interface is still needed even without a result, because this
            ' Sub and the Function above share a name and the cast selects the contract member.
            Dim retVal As TalroZo.MilaLiaWS.TransferenciaNaNuvem.SendStudentToExportResponse = CType(Me, TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap).SendStudentToExport(inValue)
        End Sub
        
        ''' <summary>
        ''' Message-level form of the operation that carries the Imported suffix; it is a separate
        ''' operation from MoveStudentToImportState below despite the near-identical name.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function MoveStudentToImportedState(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportedStateRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportedStateResponse Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap.MoveStudentToImportedState
            Return MyBase.Channel.MoveStudentToImportedState(request)
        End Function
        
        ''' <summary>
        ''' Identifies the target by process number plus sender and receiver IDs; nothing here
        ''' checks that the three values belong together, which is left to the service.
        ''' </summary>
        Public Sub MoveStudentToImportedState(ByVal process As Integer, ByVal senderID As String, ByVal receiverID As String)
            Dim inValue As TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportedStateRequest = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportedStateRequest()
            inValue.Body = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportedStateRequestBody()
            inValue.Body.process = process
            inValue.Body.senderID = senderID
            inValue.Body.receiverID = receiverID
            Dim retVal As TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportedStateResponse = CType(Me, TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap).MoveStudentToImportedState(inValue)
        End Sub
        
        ''' <summary>
        ''' Message-level form of MoveStudentToImportState, distinct from
        ''' MoveStudentToImportedState; swapping the two calls the other service operation.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function MoveStudentToImportState(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportStateRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportStateResponse Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap.MoveStudentToImportState
            Return MyBase.Channel.MoveStudentToImportState(request)
        End Function
        
        ''' <summary>
        ''' Takes the same three identifiers as MoveStudentToImportedState and likewise returns
        ''' nothing to the caller.
        ''' </summary>
        Public Sub MoveStudentToImportState(ByVal process As Integer, ByVal senderID As String, ByVal receiverID As String)
            Dim inValue As TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportStateRequest = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportStateRequest()
            inValue.Body = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportStateRequestBody()
            inValue.Body.process = process
            inValue.Body.senderID = senderID
            inValue.Body.receiverID = receiverID
            Dim retVal As TalroZo.MilaLiaWS.TransferenciaNaNuvem.MoveStudentToImportStateResponse = CType(Me, TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap).MoveStudentToImportState(inValue)
        End Sub
        
        ''' <summary>
        ''' Message-level delete, forwarded to the channel unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function DeleteStudent(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.DeleteStudentRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.DeleteStudentResponse Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap.DeleteStudent
            Return MyBase.Channel.DeleteStudent(request)
        End Function
        
        ''' <summary>
        ''' Unlike the two move operations, this wrapper returns the Boolean result from the
        ''' response body, so the caller can tell what the service reported for the delete.
        ''' </summary>
        Public Function DeleteStudent(ByVal process As Integer, ByVal senderID As String, ByVal receiverID As String) As Boolean
            Dim inValue As TalroZo.MilaLiaWS.TransferenciaNaNuvem.DeleteStudentRequest = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.DeleteStudentRequest()
            inValue.Body = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.DeleteStudentRequestBody()
            inValue.Body.process = process
            inValue.Body.senderID = senderID
            inValue.Body.receiverID = receiverID
            Dim retVal As TalroZo.MilaLiaWS.TransferenciaNaNuvem.DeleteStudentResponse = CType(Me, TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap).DeleteStudent(inValue)
            ' As with the other wrappers, a response with no body throws here instead of yielding
            ' False.
            Return retVal.Body.DeleteStudentResult
        End Function
        
        ''' <summary>
        ''' Message-level form of a parameterless operation; the request still carries an empty body
        ''' object.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function LoadSchoolsInovar(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarResponse Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap.LoadSchoolsInovar
            Return MyBase.Channel.LoadSchoolsInovar(request)
        End Function
        
        ''' <summary>
        ''' The body is created even though it has no fields, so the request has the body element
        ''' the contract defines.
        ''' </summary>
        Public Function LoadSchoolsInovar() As TalroZo.MilaLiaWS.TransferenciaNaNuvem.DTOSchool()
            Dim inValue As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarRequest = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarRequest()
            inValue.Body = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarRequestBody()
            Dim retVal As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarResponse = CType(Me, TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap).LoadSchoolsInovar(inValue)
            Return retVal.Body.LoadSchoolsInovarResult
        End Function
        
        ''' <summary>
        ''' Separate service operation from LoadSchoolsInovar with the same empty request and the
        ''' same DTOSchool array result type.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function LoadSchoolsInovarNew(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarNewRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarNewResponse Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap.LoadSchoolsInovarNew
            Return MyBase.Channel.LoadSchoolsInovarNew(request)
        End Function
        
        ''' <summary>
        ''' Same pattern as LoadSchoolsInovar but calls LoadSchoolsInovarNew, so the two can return
        ''' different school lists.
        ''' </summary>
        Public Function LoadSchoolsInovarNew() As TalroZo.MilaLiaWS.TransferenciaNaNuvem.DTOSchool()
            Dim inValue As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarNewRequest = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarNewRequest()
            inValue.Body = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarNewRequestBody()
            Dim retVal As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadSchoolsInovarNewResponse = CType(Me, TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap).LoadSchoolsInovarNew(inValue)
            Return retVal.Body.LoadSchoolsInovarNewResult
        End Function
        
        ''' <summary>
        ''' Message-level form of the third school-list operation, forwarded to the channel
        ''' unchanged.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function LoadAllSchools(ByVal request As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadAllSchoolsRequest) As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadAllSchoolsResponse Implements TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap.LoadAllSchools
            Return MyBase.Channel.LoadAllSchools(request)
        End Function
        
        ''' <summary>
        ''' Builds the empty request, calls LoadAllSchools through the contract interface and
        ''' returns the DTOSchool array from the response body.
        ''' </summary>
        Public Function LoadAllSchools() As TalroZo.MilaLiaWS.TransferenciaNaNuvem.DTOSchool()
            Dim inValue As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadAllSchoolsRequest = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadAllSchoolsRequest()
            inValue.Body = New TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadAllSchoolsRequestBody()
            Dim retVal As TalroZo.MilaLiaWS.TransferenciaNaNuvem.LoadAllSchoolsResponse = CType(Me, TalroZo.MilaLiaWS.TransferenciaNaNuvem.InovarWebServiceSoap).LoadAllSchools(inValue)
            Return retVal.Body.LoadAllSchoolsResult
        End Function
    End Class
End Namespace
