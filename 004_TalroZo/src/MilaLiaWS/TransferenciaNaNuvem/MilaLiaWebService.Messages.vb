Option Strict On
Option Explicit On

Namespace MilaLiaWS.TransferenciaNaNuvem

    ''' <summary>
    ''' A student's transfer record, as the transfer service keeps it.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class DTOTransactions
    End Class

    ''' <summary>
    ''' A school, as the transfer service lists them.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class DTOSchool
    End Class

    ''' <summary>
    ''' Serialized as an ArrayOfString element whose items are each written as a "string" element,
    ''' in the same namespace as the messages. Because it inherits List(Of String), callers can read
    ''' and fill the result as an ordinary list. Changing Name or ItemName would change the XML it
    ''' expects.
    ''' </summary>
    <System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ArrayOfString", [Namespace]:="http://tempuri.org/", ItemName:="string")>
    Public Class ArrayOfString
        Inherits System.Collections.Generic.List(Of String)
    End Class

    ''' <summary>
    ''' With IsWrapped set to False, no element named after the message class is added, so the body
    ''' member becomes the only child of the SOAP body. Its Name gives that element the operation's
    ''' name, and the matching body class supplies the parameters inside it. Every request and
    ''' response class in this file follows this pairing of a message class with a body class.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetStudentToCallingSchoolRequest
        ''' <summary>
        ''' The element name and namespace here must match what the service expects for this
        ''' operation. Nothing on this side checks them before the call is sent.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetStudentToCallingSchool", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As GetStudentToCallingSchoolRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class GetStudentToCallingSchoolRequestBody
        ''' <summary>
        ''' EmitDefaultValue False leaves the schoolID element out entirely when the field is
        ''' Nothing, rather than sending it empty. An unset school therefore reaches the service as
        ''' a request with no school element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public schoolID As String
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetStudentToCallingSchoolResponse
        ''' <summary>
        ''' For Body to be filled, the reply's body element must carry this name and namespace.
        ''' Response names are the operation name with "Response" appended, and each one must match
        ''' what the service writes.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetStudentToCallingSchoolResponse", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As GetStudentToCallingSchoolResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class GetStudentToCallingSchoolResponseBody
        ''' <summary>
        ''' No Name is given, so the field name itself is the element name, and renaming the field
        ''' changes the XML it reads. Members are optional by default, so an absent result element
        ''' leaves the array Nothing rather than empty. Callers need to test for Nothing before
        ''' iterating.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public GetStudentToCallingSchoolResult As DTOTransactions()
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetListOfStudentFileNamesToCallingSchoolRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetListOfStudentFileNamesToCallingSchool", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As GetListOfStudentFileNamesToCallingSchoolRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class GetListOfStudentFileNamesToCallingSchoolRequestBody
        ''' <summary>
        ''' This has the same shape as the GetStudentToCallingSchool request, with one optional
        ''' schoolID. Only the element names tell the service which operation is meant.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public schoolID As String
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetListOfStudentFileNamesToCallingSchoolResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetListOfStudentFileNamesToCallingSchoolResponse", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As GetListOfStudentFileNamesToCallingSchoolResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class GetListOfStudentFileNamesToCallingSchoolResponseBody
        ''' <summary>
        ''' Typed as ArrayOfString rather than String(), so each returned item is read under the
        ''' "string" item name declared on that class.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public GetListOfStudentFileNamesToCallingSchoolResult As ArrayOfString
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetListOfStudentFileNamesToCallingSchoolAlreadyImportedRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetListOfStudentFileNamesToCallingSchoolAlreadyImported", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As GetListOfStudentFileNamesToCallingSchoolAlreadyImportedRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class GetListOfStudentFileNamesToCallingSchoolAlreadyImportedRequestBody
        ''' <summary>
        ''' Order fixes the element sequence as schoolID, then hojeYYYYmmDD, then termoYYYYmmDD. The
        ''' serializer writes members by Order before their names, so changing these numbers
        ''' reorders the XML that goes out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public schoolID As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>
        Public hojeYYYYmmDD As String
        ''' <summary>
        ''' Both date fields travel as plain strings. No date conversion or format check happens
        ''' here, so the caller must build the text in the layout the service reads. A Nothing value
        ''' drops the element from the request.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)>
        Public termoYYYYmmDD As String
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetListOfStudentFileNamesToCallingSchoolAlreadyImportedResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetListOfStudentFileNamesToCallingSchoolAlreadyImportedResponse", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As GetListOfStudentFileNamesToCallingSchoolAlreadyImportedResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class GetListOfStudentFileNamesToCallingSchoolAlreadyImportedResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public GetListOfStudentFileNamesToCallingSchoolAlreadyImportedResult As ArrayOfString
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetStudentByFileNameRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetStudentByFileName", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As GetStudentByFileNameRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class GetStudentByFileNameRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public schoolID As String
        ''' <summary>
        ''' schoolID is written first and fileName second, following Order. Either field left
        ''' Nothing is omitted rather than sent empty.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>
        Public fileName As String
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetStudentByFileNameResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetStudentByFileNameResponse", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As GetStudentByFileNameResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class GetStudentByFileNameResponseBody
        ''' <summary>
        ''' This result is a single transfer record, unlike the arrays of the by-school operations.
        ''' An absent result element leaves it Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public GetStudentByFileNameResult As DTOTransactions
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetStudentAlreadyImportedByFileNameRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetStudentAlreadyImportedByFileName", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As GetStudentAlreadyImportedByFileNameRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class GetStudentAlreadyImportedByFileNameRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public schoolID As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>
        Public fileName As String
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetStudentAlreadyImportedByFileNameResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetStudentAlreadyImportedByFileNameResponse", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As GetStudentAlreadyImportedByFileNameResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class GetStudentAlreadyImportedByFileNameResponseBody
        ''' <summary>
        ''' This has the same single-record shape as GetStudentByFileName's result. The two
        ''' operations are told apart only by their element names.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public GetStudentAlreadyImportedByFileNameResult As DTOTransactions
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetStudentToCallingSchoolAlreadyImportedRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetStudentToCallingSchoolAlreadyImported", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As GetStudentToCallingSchoolAlreadyImportedRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class GetStudentToCallingSchoolAlreadyImportedRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public schoolID As String
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetStudentToCallingSchoolAlreadyImportedResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetStudentToCallingSchoolAlreadyImportedResponse", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As GetStudentToCallingSchoolAlreadyImportedResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class GetStudentToCallingSchoolAlreadyImportedResponseBody
        ''' <summary>
        ''' Like GetStudentToCallingSchool, this returns an array of transfer records, but for the
        ''' operation named after the already-imported ones. It is Nothing when the reply holds no
        ''' result element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public GetStudentToCallingSchoolAlreadyImportedResult As DTOTransactions()
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class SendStudentToExportRequest
        ''' <summary>
        ''' The request body is sent under the SendStudentToExport element, while the matching
        ''' response class declares no body members at all.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SendStudentToExport", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As SendStudentToExportRequestBody
    End Class

    ''' <summary>
    ''' With no body members, the reply carries an empty SOAP body and gives the caller no value to
    ''' inspect. Completion can only be judged by the call returning without a fault.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class SendStudentToExportResponse
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class MoveStudentToImportedStateRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="MoveStudentToImportedState", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As MoveStudentToImportedStateRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class MoveStudentToImportedStateRequestBody
        ''' <summary>
        ''' process is not marked EmitDefaultValue False, so it is always written. A zero process
        ''' number is sent as 0 rather than dropped, whereas senderID and receiverID vanish from the
        ''' request when they are Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>
        Public process As Integer
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>
        Public senderID As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)>
        Public receiverID As String
    End Class

    ''' <summary>
    ''' This reply is empty, like the SendStudentToExport reply, so the move returns nothing to
    ''' check beyond the absence of a fault.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class MoveStudentToImportedStateResponse
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class MoveStudentToImportStateRequest
        ''' <summary>
        ''' This request has the same three fields in the same order as MoveStudentToImportedState.
        ''' Only the element name differs, so using the wrong request class calls the other
        ''' operation.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="MoveStudentToImportState", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As MoveStudentToImportStateRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class MoveStudentToImportStateRequestBody
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>
        Public process As Integer
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>
        Public senderID As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)>
        Public receiverID As String
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class MoveStudentToImportStateResponse
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class DeleteStudentRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteStudent", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As DeleteStudentRequestBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class DeleteStudentRequestBody
        ''' <summary>
        ''' process, senderID and receiverID follow the same rules as in the move requests: the
        ''' number is always sent, and the two strings are omitted when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>
        Public process As Integer
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)>
        Public senderID As String
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)>
        Public receiverID As String
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class DeleteStudentResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="DeleteStudentResponse", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As DeleteStudentResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class DeleteStudentResponseBody
        ''' <summary>
        ''' Without EmitDefaultValue False, a False result is still written as an explicit value. An
        ''' absent element also reads as False, the Boolean default, so on this side a missing
        ''' result cannot be told from a False one.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>
        Public DeleteStudentResult As Boolean
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class LoadSchoolsInovarRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="LoadSchoolsInovar", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As LoadSchoolsInovarRequestBody
    End Class

    ''' <summary>
    ''' The body declares no members, so the request is just an empty LoadSchoolsInovar element. The
    ''' operation takes no parameters.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class LoadSchoolsInovarRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class LoadSchoolsInovarResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="LoadSchoolsInovarResponse", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As LoadSchoolsInovarResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class LoadSchoolsInovarResponseBody
        ''' <summary>
        ''' The result is an array of school records, omitted from the reply when Nothing and left
        ''' Nothing here when the reply lacks it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public LoadSchoolsInovarResult As DTOSchool()
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class LoadSchoolsInovarNewRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="LoadSchoolsInovarNew", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As LoadSchoolsInovarNewRequestBody
    End Class

    ''' <summary>
    ''' Empty like the LoadSchoolsInovar body: the request is only an empty LoadSchoolsInovarNew
    ''' element.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class LoadSchoolsInovarNewRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class LoadSchoolsInovarNewResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="LoadSchoolsInovarNewResponse", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As LoadSchoolsInovarNewResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class LoadSchoolsInovarNewResponseBody
        ''' <summary>
        ''' This has the same array-of-schools shape as LoadSchoolsInovar. The two operations differ
        ''' only in their element names.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public LoadSchoolsInovarNewResult As DTOSchool()
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class LoadAllSchoolsRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="LoadAllSchools", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As LoadAllSchoolsRequestBody
    End Class

    ''' <summary>
    ''' This request also carries no parameters. Only the LoadAllSchools element name sets it apart
    ''' from the other school-list calls.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class LoadAllSchoolsRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class LoadAllSchoolsResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="LoadAllSchoolsResponse", [Namespace]:="http://tempuri.org/", Order:=0)>
        Public Body As LoadAllSchoolsResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://tempuri.org/")>
    Public Class LoadAllSchoolsResponseBody
        ''' <summary>
        ''' This is the third operation returning DTOSchool arrays. Which list the caller gets
        ''' depends only on which message pair is sent, not on any field inside it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public LoadAllSchoolsResult As DTOSchool()
    End Class

End Namespace
