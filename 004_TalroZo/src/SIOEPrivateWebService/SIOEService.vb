' Defines the WCF client contract for the sioe service, covering worker records, worker exits and
' atividade social. Each operation is declared twice, once blocking and once returning a Task.
' Both forms carry the same Action and ReplyAction, so WCF maps them to one SOAP operation.
' Requests and most responses are dedicated message types, while every Submit operation returns
' the shared SIOEResponse.
Option Strict Off
Option Explicit On

Imports System.ServiceModel
Imports System.Threading.Tasks
Namespace SIOEPrivateWebService
    
    ''' <summary>
    ''' ConfigurationName must match the contract named by the client endpoint in the application
    ''' configuration, and the sioe Namespace is the prefix of every Action below. Changing either
    ''' breaks endpoint lookup or message matching.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="sioe", ConfigurationName:="SIOEPrivateWebService.SIOEService")>  _
    Public Interface SIOEService
        
        ''' <summary>
        ''' The server dispatches on the Action string, so method names can change but the Action
        ''' and ReplyAction text must stay exactly as the service expects.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/SubmitFichaTrabalhador", ReplyAction:="sioe/SIOEService/SubmitFichaTrabalhadorResponse")>  _
        Function SubmitFichaTrabalhador(ByVal request As SubmitFichaTrabalhadorRequest) As SIOEResponse
        
        ''' <summary>
        ''' Shares the Action of SubmitFichaTrabalhador, so WCF treats both as one operation;
        ''' awaiting this Task keeps the calling thread free during the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/SubmitFichaTrabalhador", ReplyAction:="sioe/SIOEService/SubmitFichaTrabalhadorResponse")>  _
        Function SubmitFichaTrabalhadorAsync(ByVal request As SubmitFichaTrabalhadorRequest) As System.Threading.Tasks.Task(Of SIOEResponse)
        
        ''' <summary>
        ''' Unlike the Submit operations, this returns its own
        ''' ListPeriodosReferenciaFichaTrabalhadorResponse type rather than SIOEResponse.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/ListPeriodosReferenciaFichaTrabalhador", ReplyAction:="sioe/SIOEService/ListPeriodosReferenciaFichaTrabalhadorResponse")>  _
        Function ListPeriodosReferenciaFichaTrabalhador(ByVal request As ListPeriodosReferenciaFichaTrabalhadorRequest) As ListPeriodosReferenciaFichaTrabalhadorResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/ListPeriodosReferenciaFichaTrabalhador", ReplyAction:="sioe/SIOEService/ListPeriodosReferenciaFichaTrabalhadorResponse")>  _
        Function ListPeriodosReferenciaFichaTrabalhadorAsync(ByVal request As ListPeriodosReferenciaFichaTrabalhadorRequest) As System.Threading.Tasks.Task(Of ListPeriodosReferenciaFichaTrabalhadorResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/SearchFichaTrabalhador", ReplyAction:="sioe/SIOEService/SearchFichaTrabalhadorResponse")>  _
        Function SearchFichaTrabalhador(ByVal request As SearchFichaTrabalhadorRequest) As SearchFichaTrabalhadorResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/SearchFichaTrabalhador", ReplyAction:="sioe/SIOEService/SearchFichaTrabalhadorResponse")>  _
        Function SearchFichaTrabalhadorAsync(ByVal request As SearchFichaTrabalhadorRequest) As System.Threading.Tasks.Task(Of SearchFichaTrabalhadorResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/GetDetalheFichaTrabalhador", ReplyAction:="sioe/SIOEService/GetDetalheFichaTrabalhadorResponse")>  _
        Function GetDetalheFichaTrabalhador(ByVal request As GetDetalheFichaTrabalhadorRequest) As GetDetalheFichaTrabalhadorResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/GetDetalheFichaTrabalhador", ReplyAction:="sioe/SIOEService/GetDetalheFichaTrabalhadorResponse")>  _
        Function GetDetalheFichaTrabalhadorAsync(ByVal request As GetDetalheFichaTrabalhadorRequest) As System.Threading.Tasks.Task(Of GetDetalheFichaTrabalhadorResponse)
        
        ''' <summary>
        ''' The Action uses the plural SearchSaidasTrabalhador while the request and response types
        ''' use the singular. The Action text is what goes on the wire, so it must not be changed to
        ''' match the type names.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/SearchSaidasTrabalhador", ReplyAction:="sioe/SIOEService/SearchSaidasTrabalhadorResponse")>  _
        Function SearchSaidasTrabalhador(ByVal request As SearchSaidaTrabalhadorRequest) As SearchSaidaTrabalhadorResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/SearchSaidasTrabalhador", ReplyAction:="sioe/SIOEService/SearchSaidasTrabalhadorResponse")>  _
        Function SearchSaidasTrabalhadorAsync(ByVal request As SearchSaidaTrabalhadorRequest) As System.Threading.Tasks.Task(Of SearchSaidaTrabalhadorResponse)
        
        ''' <summary>
        ''' Like the other Submit operations, it returns the common SIOEResponse, so callers read
        ''' one result shape for every submission.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/SubmitSaidaTrabalhador", ReplyAction:="sioe/SIOEService/SubmitSaidaTrabalhadorResponse")>  _
        Function SubmitSaidaTrabalhador(ByVal request As SubmitSaidaTrabalhadorRequest) As SIOEResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/SubmitSaidaTrabalhador", ReplyAction:="sioe/SIOEService/SubmitSaidaTrabalhadorResponse")>  _
        Function SubmitSaidaTrabalhadorAsync(ByVal request As SubmitSaidaTrabalhadorRequest) As System.Threading.Tasks.Task(Of SIOEResponse)
        
        ''' <summary>
        ''' Read counterpart of SubmitAtividadeSocial, using its own GetAtividadeSocialRequest and
        ''' GetAtividadeSocialResponse message types.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/GetAtividadeSocial", ReplyAction:="sioe/SIOEService/GetAtividadeSocialResponse")>  _
        Function GetAtividadeSocial(ByVal request As GetAtividadeSocialRequest) As GetAtividadeSocialResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/GetAtividadeSocial", ReplyAction:="sioe/SIOEService/GetAtividadeSocialResponse")>  _
        Function GetAtividadeSocialAsync(ByVal request As GetAtividadeSocialRequest) As System.Threading.Tasks.Task(Of GetAtividadeSocialResponse)
        
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/SubmitAtividadeSocial", ReplyAction:="sioe/SIOEService/SubmitAtividadeSocialResponse")>  _
        Function SubmitAtividadeSocial(ByVal request As SubmitAtividadeSocialRequest) As SIOEResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="sioe/SIOEService/SubmitAtividadeSocial", ReplyAction:="sioe/SIOEService/SubmitAtividadeSocialResponse")>  _
        Function SubmitAtividadeSocialAsync(ByVal request As SubmitAtividadeSocialRequest) As System.Threading.Tasks.Task(Of SIOEResponse)
    End Interface
    
End Namespace
