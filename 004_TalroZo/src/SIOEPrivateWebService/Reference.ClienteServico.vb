Namespace SIOEPrivateWebService

    ''' <summary>
    ''' The DataContract Name and Namespace must match the service's; changing them leaves the
    ''' fields empty on deserialization.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute(Name:="PeriodoReferencia", [Namespace]:="http://schemas.datacontract.org/2004/07/SIOE.Plus.Web.FacedWS.DataModel.Response")>
    Public Class PeriodoReferencia
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        ''' <summary>
        ''' The serializer fills this with any response elements the contract doesn't list. They are
        ''' written out again only if this same object is serialized.
        ''' </summary>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' A non-nullable Date: a missing element leaves Date.MinValue, which prints as 01-01-0001.
        ''' </summary>
        Private DataAberturaField As Date

        ''' <summary>
        ''' This is a Date value type like DataAbertura, so an absent closing date reads as
        ''' Date.MinValue, not Nothing. Compare against MinValue before treating it as a real date.
        ''' </summary>
        Private DataEncerramentoField As Date

        ''' <summary>
        ''' This is held as a String rather than a Date, so the value passes through exactly as the
        ''' service sends it, with no parsing or culture conversion here.
        ''' </summary>
        Private DataReferenciaField As String

        ''' <summary>
        ''' DataMember defaults to IsRequired False, so a string element left out of the response
        ''' stays Nothing. Callers must allow for Nothing before calling string methods on it.
        ''' </summary>
        Private DescricaoField As String

        Private EstadoField As String

        ''' <summary>
        ''' Received, but not included in the listing text.
        ''' </summary>
        Private ExcecionalField As Boolean

        ''' <summary>
        ''' Keeps elements this class doesn't declare, so newer service fields survive a round trip.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                ' This is Nothing when the received message carried no unknown elements.
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                ' The serializer sets this during deserialization. Replacing or clearing it
                ' discards the stored unknown elements, so they are lost on the next
                ' serialization.
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' Without a Name, the element name is the property name, so renaming the property changes
        ''' the wire format.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property DataAbertura() As Date
            Get
                Return Me.DataAberturaField
            End Get
            Set(value As Date)
                Me.DataAberturaField = value
            End Set
        End Property

        ''' <summary>
        ''' No Order is set, so DataContractSerializer writes and expects members in ordinal name
        ''' order: DataAbertura, DataEncerramento, DataReferencia, Descricao, Estado, Excecional. An
        ''' element that arrives out of that order is not matched to its property.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property DataEncerramento() As Date
            Get
                Return Me.DataEncerramentoField
            End Get
            Set(value As Date)
                Me.DataEncerramentoField = value
            End Set
        End Property

        ''' <summary>
        ''' DataReferencia sorts ahead of Descricao because the ordinal comparison ranks "Dat"
        ''' before "Des". Renaming either property can change the expected element order.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property DataReferencia() As String
            Get
                Return Me.DataReferenciaField
            End Get
            Set(value As String)
                Me.DataReferenciaField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Descricao() As String
            Get
                Return Me.DescricaoField
            End Get
            Set(value As String)
                Me.DescricaoField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Estado() As String
            Get
                Return Me.EstadoField
            End Get
            Set(value As String)
                Me.EstadoField = value
            End Set
        End Property

        ''' <summary>
        ''' Boolean defaults to False, so a missing Excecional element can't be told apart from one
        ''' sent explicitly as false.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Excecional() As Boolean
            Get
                Return Me.ExcecionalField
            End Get
            Set(value As Boolean)
                Me.ExcecionalField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same contract namespace as PeriodoReferencia; Name and Namespace must match the service for
    ''' fields to fill.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute(Name:="ResultadoTrabalhador", [Namespace]:="http://schemas.datacontract.org/2004/07/SIOE.Plus.Web.FacedWS.DataModel.Response")>
    Public Class ResultadoTrabalhador
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        ''' <summary>
        ''' This plays the same role as in PeriodoReferencia. Unrecognised response elements are
        ''' kept here instead of being dropped.
        ''' </summary>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' A missing element leaves this Nothing, like every String member of this contract.
        ''' </summary>
        Private CodigoSIOEEntidadeField As String

        ''' <summary>
        ''' A missing element leaves Date.MinValue.
        ''' </summary>
        Private DataEstadoField As Date

        ''' <summary>
        ''' The expected ordinal order for this contract is CodigoSIOEEntidade, DataEstado,
        ''' DesignacaoEntidade, Estado, NIF, Nome, NovoTrabalhador. "NIF" precedes "Nome" because
        ''' uppercase "I" sorts before lowercase "o".
        ''' </summary>
        Private DesignacaoEntidadeField As String

        Private EstadoField As String

        ''' <summary>
        ''' The number is kept as text, so any leading zeros are preserved exactly as received. No
        ''' numeric validation happens here.
        ''' </summary>
        Private NIFField As String

        Private NomeField As String

        ''' <summary>
        ''' A missing element leaves False.
        ''' </summary>
        Private NovoTrabalhadorField As Boolean

        ''' <summary>
        ''' This lets an older client receive a response with extra fields without losing them or
        ''' failing.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property CodigoSIOEEntidade() As String
            Get
                Return Me.CodigoSIOEEntidadeField
            End Get
            Set(value As String)
                Me.CodigoSIOEEntidadeField = value
            End Set
        End Property

        ''' <summary>
        ''' An absent DataEstado yields Date.MinValue. Date comparisons or sorting on this field
        ''' must exclude that value first.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property DataEstado() As Date
            Get
                Return Me.DataEstadoField
            End Get
            Set(value As Date)
                Me.DataEstadoField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property DesignacaoEntidade() As String
            Get
                Return Me.DesignacaoEntidadeField
            End Get
            Set(value As String)
                Me.DesignacaoEntidadeField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Estado() As String
            Get
                Return Me.EstadoField
            End Get
            Set(value As String)
                Me.EstadoField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property NIF() As String
            Get
                Return Me.NIFField
            End Get
            Set(value As String)
                Me.NIFField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Nome() As String
            Get
                Return Me.NomeField
            End Get
            Set(value As String)
                Me.NomeField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property NovoTrabalhador() As Boolean
            Get
                Return Me.NovoTrabalhadorField
            End Get
            Set(value As Boolean)
                Me.NovoTrabalhadorField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Each operation forwards to the channel created by ClientBase; the Async variants return a
    ''' Task for the same operation. CriaClientePrivado uses the binding and address constructor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")>
    Public Class SIOEServiceClient
        Inherits System.ServiceModel.ClientBase(Of SIOEService)
        Implements SIOEService

        ''' <summary>
        ''' Reads the endpoint for this contract from the application configuration.
        ''' </summary>
        Public Sub New()
            ' With no name, ClientBase looks for the single configured endpoint for the
            ' SIOEService contract. Construction fails when there is none or more than one.
            MyBase.New()
        End Sub

        Public Sub New(endpointConfigurationName As String)
            ' This selects the endpoint element whose name matches. Construction throws if no
            ' endpoint with that name is configured for this contract.
            MyBase.New(endpointConfigurationName)
        End Sub

        Public Sub New(endpointConfigurationName As String, remoteAddress As String)
            ' The binding and behaviours come from the named endpoint, but the address is replaced
            ' by remoteAddress, which must be an absolute URI.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(endpointConfigurationName As String, remoteAddress As System.ServiceModel.EndpointAddress)
            ' This is the same as the string overload, but an EndpointAddress can also carry
            ' identity and address headers.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(binding As System.ServiceModel.Channels.Binding, remoteAddress As System.ServiceModel.EndpointAddress)
            ' This overload needs no configuration file. The binding and address alone decide
            ' transport and security, so both must be fully set before this call.
            MyBase.New(binding, remoteAddress)
        End Sub

        Public Function SubmitFichaTrabalhador(request As SubmitFichaTrabalhadorRequest) As SIOEResponse Implements SIOEService.SubmitFichaTrabalhador
            ' The channel is created the first time Channel is read, and the client opens
            ' implicitly on its first call. Communication errors and faults propagate as
            ' exceptions here. A faulted client can't be reused and must be aborted and replaced.
            Return MyBase.Channel.SubmitFichaTrabalhador(request)
        End Function

        Public Function SubmitFichaTrabalhadorAsync(request As SubmitFichaTrabalhadorRequest) As System.Threading.Tasks.Task(Of SIOEResponse) Implements SIOEService.SubmitFichaTrabalhadorAsync
            ' The returned Task completes when the reply arrives. Communication errors surface
            ' when the task is awaited, not when this method returns.
            Return MyBase.Channel.SubmitFichaTrabalhadorAsync(request)
        End Function

        ''' <summary>
        ''' Called through SIOESyncProxy.Executar, so the Authorization header is added to the
        ''' message.
        ''' </summary>
        Public Function ListPeriodosReferenciaFichaTrabalhador(request As ListPeriodosReferenciaFichaTrabalhadorRequest) As ListPeriodosReferenciaFichaTrabalhadorResponse Implements SIOEService.ListPeriodosReferenciaFichaTrabalhador
            ' This call blocks the calling thread until the reply arrives or the binding's send
            ' timeout expires.
            Return MyBase.Channel.ListPeriodosReferenciaFichaTrabalhador(request)
        End Function

        Public Function ListPeriodosReferenciaFichaTrabalhadorAsync(request As ListPeriodosReferenciaFichaTrabalhadorRequest) As System.Threading.Tasks.Task(Of ListPeriodosReferenciaFichaTrabalhadorResponse) Implements SIOEService.ListPeriodosReferenciaFichaTrabalhadorAsync
            ' This uses the same channel as the synchronous variant, so a failure in either one
            ' faults the client for both.
            Return MyBase.Channel.ListPeriodosReferenciaFichaTrabalhadorAsync(request)
        End Function

        Public Function SearchFichaTrabalhador(request As SearchFichaTrabalhadorRequest) As SearchFichaTrabalhadorResponse Implements SIOEService.SearchFichaTrabalhador
            ' This operation returns its own response type, unlike SubmitFichaTrabalhador,
            ' SubmitSaidaTrabalhador and SubmitAtividadeSocial, which all return SIOEResponse.
            Return MyBase.Channel.SearchFichaTrabalhador(request)
        End Function

        Public Function SearchFichaTrabalhadorAsync(request As SearchFichaTrabalhadorRequest) As System.Threading.Tasks.Task(Of SearchFichaTrabalhadorResponse) Implements SIOEService.SearchFichaTrabalhadorAsync
            Return MyBase.Channel.SearchFichaTrabalhadorAsync(request)
        End Function

        Public Function GetDetalheFichaTrabalhador(request As GetDetalheFichaTrabalhadorRequest) As GetDetalheFichaTrabalhadorResponse Implements SIOEService.GetDetalheFichaTrabalhador
            ' A reply that doesn't match the response contract fails when it is deserialized, and
            ' that error is raised from this call.
            Return MyBase.Channel.GetDetalheFichaTrabalhador(request)
        End Function

        Public Function GetDetalheFichaTrabalhadorAsync(request As GetDetalheFichaTrabalhadorRequest) As System.Threading.Tasks.Task(Of GetDetalheFichaTrabalhadorResponse) Implements SIOEService.GetDetalheFichaTrabalhadorAsync
            Return MyBase.Channel.GetDetalheFichaTrabalhadorAsync(request)
        End Function

        Public Function SearchSaidasTrabalhador(request As SearchSaidaTrabalhadorRequest) As SearchSaidaTrabalhadorResponse Implements SIOEService.SearchSaidasTrabalhador
            ' The request and response types are named SearchSaidaTrabalhador (singular) while the
            ' operation is SearchSaidasTrabalhador (plural). Code that refers to either must use
            ' each name exactly as written.
            Return MyBase.Channel.SearchSaidasTrabalhador(request)
        End Function

        Public Function SearchSaidasTrabalhadorAsync(request As SearchSaidaTrabalhadorRequest) As System.Threading.Tasks.Task(Of SearchSaidaTrabalhadorResponse) Implements SIOEService.SearchSaidasTrabalhadorAsync
            Return MyBase.Channel.SearchSaidasTrabalhadorAsync(request)
        End Function

        Public Function SubmitSaidaTrabalhador(request As SubmitSaidaTrabalhadorRequest) As SIOEResponse Implements SIOEService.SubmitSaidaTrabalhador
            ' This shares the SIOEResponse return type with the other submit operations, so one
            ' handler can process the results of all three.
            Return MyBase.Channel.SubmitSaidaTrabalhador(request)
        End Function

        Public Function SubmitSaidaTrabalhadorAsync(request As SubmitSaidaTrabalhadorRequest) As System.Threading.Tasks.Task(Of SIOEResponse) Implements SIOEService.SubmitSaidaTrabalhadorAsync
            Return MyBase.Channel.SubmitSaidaTrabalhadorAsync(request)
        End Function

        Public Function GetAtividadeSocial(request As GetAtividadeSocialRequest) As GetAtividadeSocialResponse Implements SIOEService.GetAtividadeSocial
            ' Like the other reads, this returns data only; nothing is sent to the service beyond
            ' the request object.
            Return MyBase.Channel.GetAtividadeSocial(request)
        End Function

        Public Function GetAtividadeSocialAsync(request As GetAtividadeSocialRequest) As System.Threading.Tasks.Task(Of GetAtividadeSocialResponse) Implements SIOEService.GetAtividadeSocialAsync
            Return MyBase.Channel.GetAtividadeSocialAsync(request)
        End Function

        Public Function SubmitAtividadeSocial(request As SubmitAtividadeSocialRequest) As SIOEResponse Implements SIOEService.SubmitAtividadeSocial
            ' This forwards the request unchanged. Any checks on its contents happen in the caller
            ' or at the service, not in this client.
            Return MyBase.Channel.SubmitAtividadeSocial(request)
        End Function

        Public Function SubmitAtividadeSocialAsync(request As SubmitAtividadeSocialRequest) As System.Threading.Tasks.Task(Of SIOEResponse) Implements SIOEService.SubmitAtividadeSocialAsync
            ' The Task variant behaves like the synchronous call, but a fault is observed only
            ' when the task is awaited or its result is read.
            Return MyBase.Channel.SubmitAtividadeSocialAsync(request)
        End Function
    End Class

End Namespace
