Option Strict On
Option Explicit On


Namespace Sige3ws36
    
    ''' <summary>
    ''' ConfigurationName must match the contract attribute of the client endpoint in configuration.
    ''' Renaming the interface does not break that lookup, but changing this string does. No
    ''' Namespace is given, so the contract uses the default namespace, which matches the prefix of
    ''' every Action below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="Sige3ws36.SIGE3WebServiceSoap")>  _
    Public Interface SIGE3WebServiceSoap
        
        ''' <summary>
        ''' Every operation in this contract carries the same three attributes, and a new operation
        ''' needs all three. XmlSerializerFormat makes XmlSerializer, not DataContractSerializer,
        ''' build the SOAP body. Parameter names, including their casing, become element names in
        ''' the request. SupportFaults makes fault details go through XmlSerializer as well. Action
        ''' must equal the SOAP action the server expects, character for character. Each operation
        ''' needs a distinct Action, or WCF throws when it builds the contract. ReplyAction "*"
        ''' means the action header of the reply is not checked against a fixed value.
        ''' ServiceKnownType registers WSBase with the serializer for this operation.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllDisciplinaWithExternalID", ReplyAction:="*")>  _
        Function GetAllDisciplinaWithExternalID() As WSDisciplina()
        
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllDisciplinaWithoutExternalID", ReplyAction:="*")>  _
        Function GetAllDisciplinaWithoutExternalID() As WSDisciplina()
        
        ''' <summary>
        ''' PassarTodasParaSemTurma takes no arguments and returns a plain Boolean, not one of the
        ''' Result wrapper types. The caller therefore gets only True or False and no message text.
        ''' A server error arrives as a fault exception, not as False.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/PassarTodasParaSemTurma", ReplyAction:="*")>  _
        Function PassarTodasParaSemTurma() As Boolean
        
        ''' <summary>
        ''' Operation names and actions here are wire names. This one, SalvarUtilzador,
        ''' SelectCartoesActibuidosAfterDate and GetAllEstablecimento must keep their spelling
        ''' exactly as written. Changing a single letter in the method name or the Action stops the
        ''' server from matching the request.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarUtilzador2", ReplyAction:="*")>  _
        Function SalvarUtilzador2(ByVal utilizador As WSUtilizador) As ResultOfInt64
        
        ''' <summary>
        ''' SalvarUtilzadorByExternID takes the same WSUtilizador and returns the same ResultOfInt64
        ''' as SalvarUtilzador2, but under its own Action. Neither of them carries the Novo flag
        ''' that SalvarUtilzador has, so nothing in the request itself says whether an insert or an
        ''' update is meant. "ExternID" is part of the wire name, so it must not be expanded to
        ''' match the other ByExternalID operations.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarUtilzadorByExternID", ReplyAction:="*")>  _
        Function SalvarUtilzadorByExternID(ByVal utilizador As WSUtilizador) As ResultOfInt64
        
        ''' <summary>
        ''' GetAllEscalaoWithExternalID opens the With/Without pair for WSEscalao. GetAllEscalao and
        ''' GetListaEscaloes also return WSEscalao arrays, so four parameterless operations share
        ''' one result type. Only the Action tells them apart.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllEscalaoWithExternalID", ReplyAction:="*")>  _
        Function GetAllEscalaoWithExternalID() As WSEscalao()
        
        ''' <summary>
        ''' GetAllEscalaoWithoutExternalID has the same signature as its With counterpart above. The
        ''' client passes no filter, so which records come back is decided entirely by the Action
        ''' the call goes out under.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllEscalaoWithoutExternalID", ReplyAction:="*")>  _
        Function GetAllEscalaoWithoutExternalID() As WSEscalao()
        
        ''' <summary>
        ''' GetAllTurmaWithExternalID returns the whole set in a single reply, because the contract
        ''' has no paging parameter. Its size is therefore limited only by the binding's maximum
        ''' received message size. A single WSTurma comes from GetTurma by Long ID or from
        ''' GetTurmaByExternalID by String.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllTurmaWithExternalID", ReplyAction:="*")>  _
        Function GetAllTurmaWithExternalID() As WSTurma()
        
        ''' <summary>
        ''' GetAllTurmaWithoutExternalID mirrors the operation above. Callers should handle both a
        ''' Nothing array and an empty one before looping over the result.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllTurmaWithoutExternalID", ReplyAction:="*")>  _
        Function GetAllTurmaWithoutExternalID() As WSTurma()
        
        ''' <summary>
        ''' GetAllUtilizadorWithExternalID returns full WSUtilizador objects. GetAllUtilizadorInfo
        ''' returns the separate WSSimpleUser type, so results from the two cannot be mixed in one
        ''' typed array.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllUtilizadorWithExternalID", ReplyAction:="*")>  _
        Function GetAllUtilizadorWithExternalID() As WSUtilizador()
        
        ''' <summary>
        ''' GetAllUtilizadorWithoutExternalID is the Without counterpart above. It has the same
        ''' WSUtilizador element type and a distinct Action, and it takes no client-side filter.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllUtilizadorWithoutExternalID", ReplyAction:="*")>  _
        Function GetAllUtilizadorWithoutExternalID() As WSUtilizador()
        
        ''' <summary>
        ''' GetAllUtilizadorGrupoWithExternalID returns WSUtilizadorGrupo arrays. GetAllGrupo and
        ''' GetAllUtilizadorGrupo return the same element type, so the method a caller picks, not
        ''' the result type, decides which server operation runs.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllUtilizadorGrupoWithExternalID", ReplyAction:="*")>  _
        Function GetAllUtilizadorGrupoWithExternalID() As WSUtilizadorGrupo()
        
        ''' <summary>
        ''' GetAllUtilizadorGrupoWithoutExternalID completes the pair above and differs from it only
        ''' in its Action string.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllUtilizadorGrupoWithoutExternalID", ReplyAction:="*")>  _
        Function GetAllUtilizadorGrupoWithoutExternalID() As WSUtilizadorGrupo()
        
        ''' <summary>
        ''' GetAllHorarioWithExternalID returns WSHorario arrays. GetAllHorario,
        ''' GetHorarioByUtilizadorID and GetHorarioByExternalID return that same array type, through
        ''' separate server operations.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllHorarioWithExternalID", ReplyAction:="*")>  _
        Function GetAllHorarioWithExternalID() As WSHorario()
        
        ''' <summary>
        ''' GetAllHorarioWithoutExternalID is the Without half of the Horario pair. It takes no
        ''' arguments and returns the same WSHorario array shape.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllHorarioWithoutExternalID", ReplyAction:="*")>  _
        Function GetAllHorarioWithoutExternalID() As WSHorario()
        
        ''' <summary>
        ''' GetHorarioByUtilizadorID is keyed by a numeric Long and sent as the element
        ''' utilizadorID. It returns an array rather than a single WSHorario, so callers must expect
        ''' zero, one or several entries for one key.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetHorarioByUtilizadorID", ReplyAction:="*")>  _
        Function GetHorarioByUtilizadorID(ByVal utilizadorID As Long) As WSHorario()
        
        ''' <summary>
        ''' GetHorarioByExternalID takes a String key, which, unlike the Long in the operation
        ''' above, can be sent as Nothing. The element name is externalID, with that exact casing.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetHorarioByExternalID", ReplyAction:="*")>  _
        Function GetHorarioByExternalID(ByVal externalID As String) As WSHorario()
        
        ''' <summary>
        ''' GetDatabaseVersion takes no arguments and returns a String. The contract fixes no format
        ''' for that string, and the result can be Nothing, so parse it defensively.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetDatabaseVersion", ReplyAction:="*")>  _
        Function GetDatabaseVersion() As String
        
        ''' <summary>
        ''' GetCodeVersion is a separate operation from GetDatabaseVersion. Any comparison between
        ''' the two strings is left to the caller, since the contract defines no relationship
        ''' between them.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetCodeVersion", ReplyAction:="*")>  _
        Function GetCodeVersion() As String
        
        ''' <summary>
        ''' Date and Long parameters are value types and can never be Nothing. A Date left unset is
        ''' sent as DateTime.MinValue, and an unset Long is sent as 0. The server receives those
        ''' values as real arguments, because nothing in this contract marks them as absent.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllDocumentosNotExported", ReplyAction:="*")>  _
        Function GetAllDocumentosNotExported(ByVal dataInicio As Date, ByVal dataFim As Date, ByVal UtilizadorID As Long, ByVal TerceiroID As Long) As WSDocumento()
        
        ''' <summary>
        ''' This is a Sub but not marked one-way, so the call still blocks until the server's empty
        ''' reply arrives. Server faults still reach the caller as exceptions. ExportedIDs may be
        ''' sent as Nothing or as an empty array, and the serializer encodes the two differently.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/MarkDocumentosAsExported", ReplyAction:="*")>  _
        Sub MarkDocumentosAsExported(ByVal ExportedIDs() As Long)
        
        ''' <summary>
        ''' This operation uses message wrapper types, so its arguments and result are properties of
        ''' GetImagemProdutoRequest and GetImagemProdutoResponse, not plain parameters. Callers
        ''' build the request object and read the value off the response. AlterarFoto,
        ''' AlterarFotoUtilizadorByExternalID and GetImagemUtilizador follow the same pattern.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetImagemProduto", ReplyAction:="*")>  _
        Function GetImagemProduto(ByVal request As GetImagemProdutoRequest) As GetImagemProdutoResponse
        
        ''' <summary>
        ''' GetProdutoIOByGrupoDatas takes a whole WSProdutoGrupo object, not an ID. XmlSerializer
        ''' writes every serialisable member of that object into the request, so the caller must
        ''' fill whichever members the server reads. Both dates are Date values, so passing dataFim
        ''' before dataInicio still compiles.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetProdutoIOByGrupoDatas", ReplyAction:="*")>  _
        Function GetProdutoIOByGrupoDatas(ByVal grupo As WSProdutoGrupo, ByVal dataInicio As Date, ByVal dataFim As Date) As WSProdutoIO()
        
        ''' <summary>
        ''' GetProdutoIOByProdutoDatas follows the same pattern, with a WSProduto object as the
        ''' filter. The object can come from GetProduto, GetByCodigo or GetAllProduto. The two dates
        ''' keep the dataInicio-then-dataFim order.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetProdutoIOByProdutoDatas", ReplyAction:="*")>  _
        Function GetProdutoIOByProdutoDatas(ByVal produto As WSProduto, ByVal dataInicio As Date, ByVal dataFim As Date) As WSProdutoIO()
        
        ''' <summary>
        ''' GetProdutoIOBySectorDatas filters by a WSSectorIRS object. It is the only operation
        ''' shown that takes that type, so it is filled by the caller, not by a lookup in this
        ''' contract.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetProdutoIOBySectorDatas", ReplyAction:="*")>  _
        Function GetProdutoIOBySectorDatas(ByVal sector As WSSectorIRS, ByVal dataInicio As Date, ByVal dataFim As Date) As WSProdutoIO()
        
        ''' <summary>
        ''' GetProdutoIOByFamiliaDatas takes a WSFamilia object, which GetAllFamilia can supply. All
        ''' four ProdutoIO queries return the same WSProdutoIO array, and only the type of the first
        ''' argument and the Action tell them apart.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetProdutoIOByFamiliaDatas", ReplyAction:="*")>  _
        Function GetProdutoIOByFamiliaDatas(ByVal familia As WSFamilia, ByVal dataInicio As Date, ByVal dataFim As Date) As WSProdutoIO()
        
        ''' <summary>
        ''' The stock level comes back as a Double, while MovimentarStock takes a Single. Widening a
        ''' Single does not restore the decimal value: 0.1F becomes 0.100000001490116 as a Double.
        ''' Comparing a quantity sent with the stock read back can therefore differ in the last
        ''' digits.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetStockAData", ReplyAction:="*")>  _
        Function GetStockAData(ByVal produto As WSProduto, ByVal data As Date) As Double
        
        ''' <summary>
        ''' GetTotaisAno is the first of six parameterless GetTotais operations that all return
        ''' WSTotaisExternalID arrays. When one of them is copied to make another, its Action must
        ''' be changed as well, or the contract has two identical actions and WCF throws.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetTotaisAno", ReplyAction:="*")>  _
        Function GetTotaisAno() As WSTotaisExternalID()
        
        ''' <summary>
        ''' GetTotaisCiclo has the same shape as GetTotaisAno. Only its Action differs.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetTotaisCiclo", ReplyAction:="*")>  _
        Function GetTotaisCiclo() As WSTotaisExternalID()
        
        ''' <summary>
        ''' GetTotaisGrupo is another member of the GetTotais set. It takes no parameters and
        ''' returns the same WSTotaisExternalID array type.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetTotaisGrupo", ReplyAction:="*")>  _
        Function GetTotaisGrupo() As WSTotaisExternalID()
        
        ''' <summary>
        ''' GetTotaisHorario keeps the same signature as the other GetTotais operations. Its Action
        ''' must stay unique within the set.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetTotaisHorario", ReplyAction:="*")>  _
        Function GetTotaisHorario() As WSTotaisExternalID()
        
        ''' <summary>
        ''' GetTotaisTurma has no arguments, so each call returns the server's complete set for this
        ''' grouping in one reply.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetTotaisTurma", ReplyAction:="*")>  _
        Function GetTotaisTurma() As WSTotaisExternalID()
        
        ''' <summary>
        ''' GetTotaisUtilizador is the last of the six GetTotais operations. Its Action differs from
        ''' the other five only in its final word.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetTotaisUtilizador", ReplyAction:="*")>  _
        Function GetTotaisUtilizador() As WSTotaisExternalID()
        
        ''' <summary>
        ''' Processo is an Integer here. Values held as Long elsewhere need an explicit conversion
        ''' under Option Strict, and that conversion throws above 2,147,483,647.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetUtilizadorByProcesso", ReplyAction:="*")>  _
        Function GetUtilizadorByProcesso(ByVal Processo As Integer) As WSUtilizador
        
        ''' <summary>
        ''' GetUtilizadorByExternalID returns a single WSUtilizador, a reference type. A reply with
        ''' no record element deserialises to Nothing, so check for Nothing before use. The same
        ''' holds for GetUtilizadorByProcesso, GetUtilizadorBySerial and GetUtilizador.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetUtilizadorByExternalID", ReplyAction:="*")>  _
        Function GetUtilizadorByExternalID(ByVal ExternalID As String) As WSUtilizador
        
        ''' <summary>
        ''' GetTurmaByExternalID looks up one WSTurma by its String key. GetTurma does the same
        ''' lookup with a Long ID.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetTurmaByExternalID", ReplyAction:="*")>  _
        Function GetTurmaByExternalID(ByVal ExternalID As String) As WSTurma
        
        ''' <summary>
        ''' GetCicloByExternalID is paired with GetCiclo, which takes a Long. The String key here is
        ''' sent under the element name ExternalID.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetCicloByExternalID", ReplyAction:="*")>  _
        Function GetCicloByExternalID(ByVal ExternalID As String) As WSCiclo
        
        ''' <summary>
        ''' GetDisciplinaByExternalID returns one WSDisciplina. Its Long-keyed counterpart is
        ''' GetDisciplina.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetDisciplinaByExternalID", ReplyAction:="*")>  _
        Function GetDisciplinaByExternalID(ByVal ExternalID As String) As WSDisciplina
        
        ''' <summary>
        ''' GetEscalaoByExternalID is a single-record lookup by external ID. Its Long-keyed
        ''' counterpart is GetEscalao.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetEscalaoByExternalID", ReplyAction:="*")>  _
        Function GetEscalaoByExternalID(ByVal ExternalID As String) As WSEscalao
        
        ''' <summary>
        ''' GetAnoByExternalID is a single-record lookup returning WSAno. Its Long-keyed counterpart
        ''' is GetAno.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAnoByExternalID", ReplyAction:="*")>  _
        Function GetAnoByExternalID(ByVal ExternalID As String) As WSAno
        
        ''' <summary>
        ''' The ByExternalID operations identify records by string external IDs. Their counterparts,
        ''' such as UtilizadorAdicionarTurma and SetEscalao, use the numeric Long IDs instead. The
        ''' two kinds of key are not interchangeable, even when an external ID string happens to
        ''' contain digits.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/UtilizadorAdicionarTurmaByExternalID", ReplyAction:="*")>  _
        Function UtilizadorAdicionarTurmaByExternalID(ByVal UtilizadorExternalID As String, ByVal TurmaExternalID As String) As ResultOfBoolean
        
        ''' <summary>
        ''' UtilizadorRemoverTurmaByExternalID mirrors the Adicionar operation above, with the same
        ''' two Strings in the same order. Both are Strings, so a call with them swapped still
        ''' compiles and sends the Turma key as the Utilizador key.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/UtilizadorRemoverTurmaByExternalID", ReplyAction:="*")>  _
        Function UtilizadorRemoverTurmaByExternalID(ByVal UtilizadorExternalID As String, ByVal TurmaExternalID As String) As ResultOfBoolean
        
        ''' <summary>
        ''' SalvarNotasFaltas names the person by UtilizadorExternalID and sends notas as an array
        ''' of WSNotasDisciplinas. Each array element becomes one element in the request, and the
        ''' whole array may be sent as Nothing.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarNotasFaltas", ReplyAction:="*")>  _
        Function SalvarNotasFaltas(ByVal UtilizadorExternalID As String, ByVal notas() As WSNotasDisciplinas) As ResultOfBoolean
        
        ''' <summary>
        ''' SalvarEscalaoExternalID saves a WSEscalao without the Novo flag that SalvarEscalao
        ''' takes. It returns ResultOfInt64.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarEscalaoExternalID", ReplyAction:="*")>  _
        Function SalvarEscalaoExternalID(ByVal escalao As WSEscalao) As ResultOfInt64
        
        ''' <summary>
        ''' SalvarTurmaExternalID is the no-flag counterpart of SalvarTurma. It takes a single
        ''' WSTurma argument.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarTurmaExternalID", ReplyAction:="*")>  _
        Function SalvarTurmaExternalID(ByVal turma As WSTurma) As ResultOfInt64
        
        ''' <summary>
        ''' SalvarAnoExternalID has the same pattern as the other ExternalID save operations. It
        ''' sends only the WSAno, with no Novo flag.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarAnoExternalID", ReplyAction:="*")>  _
        Function SalvarAnoExternalID(ByVal ano As WSAno) As ResultOfInt64
        
        ''' <summary>
        ''' SalvarDisciplinaExternalID is the no-flag save for WSDisciplina, alongside
        ''' SalvarDisciplina, which takes Novo.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarDisciplinaExternalID", ReplyAction:="*")>  _
        Function SalvarDisciplinaExternalID(ByVal disciplina As WSDisciplina) As ResultOfInt64
        
        ''' <summary>
        ''' SalvarHorarioExternalID saves a WSHorario without Novo. SalvarHorario,
        ''' SalvarHorarioSalaProfessor and SalvarHorarioMultiUtilizador are separate operations on
        ''' the same type.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarHorarioExternalID", ReplyAction:="*")>  _
        Function SalvarHorarioExternalID(ByVal horario As WSHorario) As ResultOfInt64
        
        ''' <summary>
        ''' GetAllProdutoWithExternalID returns WSProduto arrays. GetAllProduto and the Without
        ''' variant return the same type under other Actions.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllProdutoWithExternalID", ReplyAction:="*")>  _
        Function GetAllProdutoWithExternalID() As WSProduto()
        
        ''' <summary>
        ''' GetAllProdutoWithoutExternalID is the Without half of the Produto pair. It takes no
        ''' filter.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllProdutoWithoutExternalID", ReplyAction:="*")>  _
        Function GetAllProdutoWithoutExternalID() As WSProduto()
        
        ''' <summary>
        ''' GetUtilizadorGrupoByExternalID sends its key as externalID, with a lower-case e. The
        ''' other operations written ExternalID would not match that element name.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetUtilizadorGrupoByExternalID", ReplyAction:="*")>  _
        Function GetUtilizadorGrupoByExternalID(ByVal externalID As String) As WSUtilizadorGrupo
        
        ''' <summary>
        ''' SalvarUtilizadorGrupoByExternalID is one of three save operations for WSUtilizadorGrupo.
        ''' Unlike SalvarGrupo and SalvarUtilizadorGrupo, it takes no Novo flag.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarUtilizadorGrupoByExternalID", ReplyAction:="*")>  _
        Function SalvarUtilizadorGrupoByExternalID(ByVal grupo As WSUtilizadorGrupo) As ResultOfInt64
        
        ''' <summary>
        ''' SetEscalaoByExternalID takes two Strings in Utilizador-then-Escalao order. SetEscalao
        ''' takes the same two keys as Longs, and the two kinds of key cannot be swapped for each
        ''' other.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SetEscalaoByExternalID", ReplyAction:="*")>  _
        Function SetEscalaoByExternalID(ByVal UtilizadorExternalID As String, ByVal EscalaoExternalID As String) As ResultOfBoolean
        
        ''' <summary>
        ''' AlterarFotoUtilizadorByExternalID passes its data inside the wrapper classes named after
        ''' the operation. Adding or renaming a member of those classes changes the message even
        ''' when this signature stays the same.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/AlterarFotoUtilizadorByExternalID", ReplyAction:="*")>  _
        Function AlterarFotoUtilizadorByExternalID(ByVal request As AlterarFotoUtilizadorByExternalIDRequest) As AlterarFotoUtilizadorByExternalIDResponse
        
        ''' <summary>
        ''' processo is a Long here, but GetUtilizadorByProcesso and Venda take an Integer. Under
        ''' Option Strict a Long must be converted explicitly to call those two. CInt throws
        ''' OverflowException for anything above 2,147,483,647, so a processo read back as a Long is
        ''' not always usable there.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ActualizarChaveUtilizador", ReplyAction:="*")>  _
        Function ActualizarChaveUtilizador(ByVal processo As Long, ByVal ExternalID As String) As Boolean
        
        ''' <summary>
        ''' ID is a numeric Long, not an external ID. corBack and corText are sent as plain
        ''' Integers.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/MudarCoresDaDisciplina", ReplyAction:="*")>  _
        Function MudarCoresDaDisciplina(ByVal ID As Long, ByVal corBack As Integer, ByVal corText As Integer) As Result
        
        ''' <summary>
        ''' quant is a Single and keeps only about seven significant digits. For example, 0.1 is
        ''' held as 0.100000001490116, and 16,777,217 becomes 16,777,216. precounitario is a Decimal
        ''' and travels without binary rounding. tipo is an enum, and XmlSerializer writes it by
        ''' member name. A value cast from an Integer that ProdutoIOTipo does not define cannot be
        ''' serialized, so the call fails before it is sent.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/MovimentarStock", ReplyAction:="*")>  _
        Function MovimentarStock(ByVal produtoExternalID As String, ByVal tipo As ProdutoIOTipo, ByVal quant As Single, ByVal armazemExternalID As String, ByVal descricao As String, ByVal precounitario As Decimal) As Result
        
        ''' <summary>
        ''' MovimentarStockByID moves stock like MovimentarStock but takes produtoID and idArmazem
        ''' as Longs instead of external-ID Strings. One call cannot mix the two kinds of key.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/MovimentarStockByID", ReplyAction:="*")>  _
        Function MovimentarStockByID(ByVal produtoID As Long, ByVal tipo As ProdutoIOTipo, ByVal quant As Single, ByVal idArmazem As Long, ByVal descricao As String, ByVal precounitario As Decimal) As Result
        
        ''' <summary>
        ''' GetAllPeriodo takes no arguments and returns WSPeriodo arrays. No other operation shown
        ''' takes a WSPeriodo.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllPeriodo", ReplyAction:="*")>  _
        Function GetAllPeriodo() As WSPeriodo()
        
        ''' <summary>
        ''' GetEmentasByDatas takes two Date values in dataInicio-then-dataFim order. XmlSerializer
        ''' writes each as xs:dateTime: a Local value carries its UTC offset, a Utc value ends in Z,
        ''' and an Unspecified one carries no zone. The same Date can therefore reach the server
        ''' meaning different instants.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetEmentasByDatas", ReplyAction:="*")>  _
        Function GetEmentasByDatas(ByVal dataInicio As Date, ByVal dataFim As Date) As WSEmenta()
        
        ''' <summary>
        ''' GetAllArmazem returns the complete WSArmazem list in one reply. It takes no parameters.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllArmazem", ReplyAction:="*")>  _
        Function GetAllArmazem() As WSArmazem()
        
        ''' <summary>
        ''' The Salvar operations that take Novo send that flag as given. Nothing in this contract
        ''' ties it to the ID carried by the object, so the caller must set the two consistently.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarAno", ReplyAction:="*")>  _
        Function SalvarAno(ByVal ano As WSAno, ByVal Novo As Boolean) As ResultOfInt64
        
        ''' <summary>
        ''' SalvarDisciplina sends a WSDisciplina with the Novo flag. It returns ResultOfInt64, like
        ''' the other Salvar operations that take Novo.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarDisciplina", ReplyAction:="*")>  _
        Function SalvarDisciplina(ByVal disciplina As WSDisciplina, ByVal Novo As Boolean) As ResultOfInt64
        
        ''' <summary>
        ''' AlterarFoto uses the AlterarFotoRequest and AlterarFotoResponse wrappers. The caller
        ''' builds the request object and reads the outcome from the response, not from a plain
        ''' return value.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/AlterarFoto", ReplyAction:="*")>  _
        Function AlterarFoto(ByVal request As AlterarFotoRequest) As AlterarFotoResponse
        
        ''' <summary>
        ''' SalvarEscalao takes the WSEscalao and Novo, in that order. Its no-flag sibling is
        ''' SalvarEscalaoExternalID.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarEscalao", ReplyAction:="*")>  _
        Function SalvarEscalao(ByVal escalao As WSEscalao, ByVal Novo As Boolean) As ResultOfInt64
        
        ''' <summary>
        ''' SalvarHorario is the Novo-flag save for one WSHorario. It returns ResultOfInt64, whereas
        ''' SalvarHorarioMultiUtilizador returns ResultOfBoolean.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarHorario", ReplyAction:="*")>  _
        Function SalvarHorario(ByVal horario As WSHorario, ByVal Novo As Boolean) As ResultOfInt64
        
        ''' <summary>
        ''' The professor is given by external ID string, while the schedule and room are passed as
        ''' whole objects. sala and horario may be Nothing on the client side, since they are
        ''' reference types.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarHorarioSalaProfessor", ReplyAction:="*")>  _
        Function SalvarHorarioSalaProfessor(ByVal horario As WSHorario, ByVal sala As WSSala, ByVal ProfessorExternalID As String) As ResultOfInt64
        
        ''' <summary>
        ''' Unlike the other Salvar operations, this one returns ResultOfBoolean, not ResultOfInt64.
        ''' utilizadores is an array of numeric IDs, and it can be sent as Nothing or as an empty
        ''' array.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarHorarioMultiUtilizador", ReplyAction:="*")>  _
        Function SalvarHorarioMultiUtilizador(ByVal horario As WSHorario, ByVal utilizadores() As Long, ByVal Novo As Boolean) As ResultOfBoolean
        
        ''' <summary>
        ''' SalvarTurma pairs a WSTurma with Novo. SalvarTurmaExternalID is the flagless variant.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarTurma", ReplyAction:="*")>  _
        Function SalvarTurma(ByVal turma As WSTurma, ByVal Novo As Boolean) As ResultOfInt64
        
        ''' <summary>
        ''' SalvarProduto is the only save operation shown for WSProduto. It takes the Novo flag
        ''' after the object.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarProduto", ReplyAction:="*")>  _
        Function SalvarProduto(ByVal produto As WSProduto, ByVal Novo As Boolean) As ResultOfInt64
        
        ''' <summary>
        ''' SalvarUtilzador is the Novo-flag save for WSUtilizador. SalvarUtilzador2 and
        ''' SalvarUtilzadorByExternID take the object alone.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarUtilzador", ReplyAction:="*")>  _
        Function SalvarUtilzador(ByVal utilizador As WSUtilizador, ByVal Novo As Boolean) As ResultOfInt64
        
        ''' <summary>
        ''' SalvarGrupo and the next operation, SalvarUtilizadorGrupo, take identical arguments of
        ''' WSUtilizadorGrupo and Novo. Only the method called, through its Action, decides which
        ''' server operation runs.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarGrupo", ReplyAction:="*")>  _
        Function SalvarGrupo(ByVal grupo As WSUtilizadorGrupo, ByVal Novo As Boolean) As ResultOfInt64
        
        ''' <summary>
        ''' SalvarUtilizadorGrupo has the same signature as SalvarGrupo above. Its Action must stay
        ''' different from that one.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarUtilizadorGrupo", ReplyAction:="*")>  _
        Function SalvarUtilizadorGrupo(ByVal grupo As WSUtilizadorGrupo, ByVal Novo As Boolean) As ResultOfInt64
        
        ''' <summary>
        ''' data is a full Date value, including a time of day. It cannot be Nothing.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SelectCartoesActibuidosAfterDate", ReplyAction:="*")>  _
        Function SelectCartoesActibuidosAfterDate(ByVal data As Date) As WSCartao()
        
        ''' <summary>
        ''' GetAllAno returns WSAno arrays. GetAllAnoWithExternalID and GetAllAnoWithoutExternalID
        ''' share that type under their own Actions.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllAno", ReplyAction:="*")>  _
        Function GetAllAno() As WSAno()
        
        ''' <summary>
        ''' GetAllProduto is the unfiltered WSProduto list, alongside the With and Without pair.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllProduto", ReplyAction:="*")>  _
        Function GetAllProduto() As WSProduto()
        
        ''' <summary>
        ''' GetUtilizadorBySerial takes a String that can be Nothing. It returns a single
        ''' WSUtilizador, which should be checked for Nothing.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetUtilizadorBySerial", ReplyAction:="*")>  _
        Function GetUtilizadorBySerial(ByVal serial As String) As WSUtilizador
        
        ''' <summary>
        ''' GetImagemUtilizador uses request and response wrappers, like GetImagemProduto. The
        ''' picture data is read from the response object, not returned directly.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetImagemUtilizador", ReplyAction:="*")>  _
        Function GetImagemUtilizador(ByVal request As GetImagemUtilizadorRequest) As GetImagemUtilizadorResponse
        
        ''' <summary>
        ''' GetAllCiclo returns WSCiclo arrays. GetAllCicloWithExternalID and
        ''' GetAllCicloWithoutExternalID return the same type.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllCiclo", ReplyAction:="*")>  _
        Function GetAllCiclo() As WSCiclo()
        
        ''' <summary>
        ''' GetAllRegimeEnsino is parameterless and returns WSRegimeEnsino arrays. It is the only
        ''' operation shown that uses that type.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllRegimeEnsino", ReplyAction:="*")>  _
        Function GetAllRegimeEnsino() As WSRegimeEnsino()
        
        ''' <summary>
        ''' GetAllDisciplina returns the same WSDisciplina array type as the With and Without pair
        ''' at the top of the interface.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllDisciplina", ReplyAction:="*")>  _
        Function GetAllDisciplina() As WSDisciplina()
        
        ''' <summary>
        ''' GetAllEscalao is one of four parameterless operations that return WSEscalao arrays.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllEscalao", ReplyAction:="*")>  _
        Function GetAllEscalao() As WSEscalao()
        
        ''' <summary>
        ''' GetAllFamilia returns the WSFamilia objects that GetProdutoIOByFamiliaDatas takes as its
        ''' filter.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllFamilia", ReplyAction:="*")>  _
        Function GetAllFamilia() As WSFamilia()
        
        ''' <summary>
        ''' GetAllPosto lists WSPosto records. The Posto-keyed operations, such as
        ''' GetFechoCaixaByDatasPosto and the GetVendas totals, take a Long PostoID instead of an
        ''' object.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllPosto", ReplyAction:="*")>  _
        Function GetAllPosto() As WSPosto()
        
        ''' <summary>
        ''' GetAllHorario returns every WSHorario in one reply, with no paging or date filter.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllHorario", ReplyAction:="*")>  _
        Function GetAllHorario() As WSHorario()
        
        ''' <summary>
        ''' GetAllSala lists WSSala objects, and SalvarHorarioSalaProfessor takes one of them as a
        ''' whole object.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllSala", ReplyAction:="*")>  _
        Function GetAllSala() As WSSala()
        
        ''' <summary>
        ''' GetAllTurma is the unfiltered WSTurma list, alongside the With and Without pair.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllTurma", ReplyAction:="*")>  _
        Function GetAllTurma() As WSTurma()
        
        ''' <summary>
        ''' GetAllUtilizador returns full WSUtilizador objects for every record in a single message.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllUtilizador", ReplyAction:="*")>  _
        Function GetAllUtilizador() As WSUtilizador()
        
        ''' <summary>
        ''' GetAllUtilizadorInfo returns WSSimpleUser, a different type from WSUtilizador. Its
        ''' elements cannot be passed where a WSUtilizador is expected, such as to SalvarUtilzador.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllUtilizadorInfo", ReplyAction:="*")>  _
        Function GetAllUtilizadorInfo() As WSSimpleUser()
        
        ''' <summary>
        ''' GetAllGrupo and the next operation, GetAllUtilizadorGrupo, both return WSUtilizadorGrupo
        ''' arrays under different Actions.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllGrupo", ReplyAction:="*")>  _
        Function GetAllGrupo() As WSUtilizadorGrupo()
        
        ''' <summary>
        ''' GetAllUtilizadorGrupo has the same signature as GetAllGrupo. Only its Action
        ''' distinguishes it.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllUtilizadorGrupo", ReplyAction:="*")>  _
        Function GetAllUtilizadorGrupo() As WSUtilizadorGrupo()
        
        ''' <summary>
        ''' GetAllRefeitorio returns WSRefeitorio arrays. No other operation shown takes that type.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllRefeitorio", ReplyAction:="*")>  _
        Function GetAllRefeitorio() As WSRefeitorio()
        
        ''' <summary>
        ''' GetAno takes a numeric Long id. Passing an external ID here is not possible without
        ''' conversion, and even then it is a different key.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAno", ReplyAction:="*")>  _
        Function GetAno(ByVal id As Long) As WSAno
        
        ''' <summary>
        ''' GetCiclo is a Long-keyed single lookup, sent as the element id in lower case.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetCiclo", ReplyAction:="*")>  _
        Function GetCiclo(ByVal id As Long) As WSCiclo
        
        ''' <summary>
        ''' GetDisciplina returns one WSDisciplina by numeric id. The result can be Nothing when the
        ''' reply holds no record.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetDisciplina", ReplyAction:="*")>  _
        Function GetDisciplina(ByVal id As Long) As WSDisciplina
        
        ''' <summary>
        ''' GetEscalao fetches by Long id. SetEscalao and GetByDatesEscalaoCiclo take the same kind
        ''' of numeric Escalao key.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetEscalao", ReplyAction:="*")>  _
        Function GetEscalao(ByVal id As Long) As WSEscalao
        
        ''' <summary>
        ''' GetHorario returns one WSHorario by Long id. ApagarHorario and DesapagarHorario take the
        ''' same numeric key, under the element name ID.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetHorario", ReplyAction:="*")>  _
        Function GetHorario(ByVal id As Long) As WSHorario
        
        ''' <summary>
        ''' GetSala looks up by Long id. GetSalaByExternalID is its String-keyed counterpart.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetSala", ReplyAction:="*")>  _
        Function GetSala(ByVal id As Long) As WSSala
        
        ''' <summary>
        ''' GetSalaByExternalID spells its parameter externalid entirely in lower case. That
        ''' spelling is the element name on the wire.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetSalaByExternalID", ReplyAction:="*")>  _
        Function GetSalaByExternalID(ByVal externalid As String) As WSSala
        
        ''' <summary>
        ''' GetUtilizadorGrupo is the Long-keyed lookup for WSUtilizadorGrupo. AddGroupToUser and
        ''' RemoveGroupFromUser take the same kind of key as GrupoID.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetUtilizadorGrupo", ReplyAction:="*")>  _
        Function GetUtilizadorGrupo(ByVal id As Long) As WSUtilizadorGrupo
        
        ''' <summary>
        ''' GetTurma fetches by numeric id. UtilizadorAdicionarTurma and UtilizadorRemoverTurma take
        ''' that numeric key as TurmaID.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetTurma", ReplyAction:="*")>  _
        Function GetTurma(ByVal id As Long) As WSTurma
        
        ''' <summary>
        ''' GetProduto is the Long-keyed product lookup. MovimentarStockByID takes the same kind of
        ''' key as produtoID.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetProduto", ReplyAction:="*")>  _
        Function GetProduto(ByVal id As Long) As WSProduto
        
        ''' <summary>
        ''' GetByCodigo and GetProdutoByCodigo have the same signature but separate actions.
        ''' Likewise GetByExternalID and GetProdutoByExternalID. Which method a caller picks decides
        ''' which server operation runs. Both pairs must keep distinct Actions, or the contract
        ''' cannot be built.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetByCodigo", ReplyAction:="*")>  _
        Function GetByCodigo(ByVal codigo As String) As WSProduto
        
        ''' <summary>
        ''' GetProdutoByCodigo has the same signature as GetByCodigo above, but runs its own server
        ''' operation through its own Action.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetProdutoByCodigo", ReplyAction:="*")>  _
        Function GetProdutoByCodigo(ByVal codigo As String) As WSProduto
        
        ''' <summary>
        ''' The parameter is named codigo even though the lookup is by external ID. Under
        ''' XmlSerializer format that name is the element the server reads, so it must stay codigo.
        ''' The same applies to the differing casings elsewhere, such as externalid, externalID,
        ''' ExternalID, UtilizadorID and utilizadorID. Each is its own wire name and must not be
        ''' normalised.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetByExternalID", ReplyAction:="*")>  _
        Function GetByExternalID(ByVal codigo As String) As WSProduto
        
        ''' <summary>
        ''' GetProdutoByExternalID also sends its key under the element name codigo. It is the
        ''' partner of GetByExternalID.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetProdutoByExternalID", ReplyAction:="*")>  _
        Function GetProdutoByExternalID(ByVal codigo As String) As WSProduto
        
        ''' <summary>
        ''' GetUtilizador takes a numeric Long id. UtilizadorID in the balance, Multa and Movimentos
        ''' operations is the same kind of key.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetUtilizador", ReplyAction:="*")>  _
        Function GetUtilizador(ByVal id As Long) As WSUtilizador
        
        ''' <summary>
        ''' SetEscalao takes two Longs in UtilizadorID-then-EscalaoID order. Both are Long, so a
        ''' swapped call compiles and sends each ID under the other's element name.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SetEscalao", ReplyAction:="*")>  _
        Function SetEscalao(ByVal UtilizadorID As Long, ByVal EscalaoID As Long) As ResultOfBoolean
        
        ''' <summary>
        ''' UtilizadorAdicionarTurma takes UtilizadorID first and TurmaID second, both Long. It
        ''' returns ResultOfBoolean.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/UtilizadorAdicionarTurma", ReplyAction:="*")>  _
        Function UtilizadorAdicionarTurma(ByVal UtilizadorID As Long, ByVal TurmaID As Long) As ResultOfBoolean
        
        ''' <summary>
        ''' UtilizadorRemoverTurma takes the same two Longs in the same order as the Adicionar call,
        ''' so undoing an add uses identical arguments.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/UtilizadorRemoverTurma", ReplyAction:="*")>  _
        Function UtilizadorRemoverTurma(ByVal UtilizadorID As Long, ByVal TurmaID As Long) As ResultOfBoolean
        
        ''' <summary>
        ''' GetListaEscaloes takes no parameters and returns WSEscalao arrays, like GetAllEscalao,
        ''' under its own Action.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetListaEscaloes", ReplyAction:="*")>  _
        Function GetListaEscaloes() As WSEscalao()
        
        ''' <summary>
        ''' No arguments and no return value, but not one-way: the caller waits for the reply, and a
        ''' fault still surfaces as an exception.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ApagarHorarios", ReplyAction:="*")>  _
        Sub ApagarHorarios()
        
        ''' <summary>
        ''' This is the GetAssiduidadeSalas request plus an external ID for the class. The professor
        ''' and class are strings, and the time window is two Date values that always carry a time
        ''' of day.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAssiduidadeSalasFiltroTurma", ReplyAction:="*")>  _
        Function GetAssiduidadeSalasFiltroTurma(ByVal externalprofessor As String, ByVal datahorai As Date, ByVal datahoraf As Date, ByVal externalturma As String) As WSAcessoSala()
        
        ''' <summary>
        ''' GetAssiduidadeSalas takes a professor external ID and two Date bounds, datahorai then
        ''' datahoraf. Both bounds carry a time of day, so the window is as exact as the time parts
        ''' the caller supplies.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAssiduidadeSalas", ReplyAction:="*")>  _
        Function GetAssiduidadeSalas(ByVal externalprofessor As String, ByVal datahorai As Date, ByVal datahoraf As Date) As WSAcessoSala()
        
        ''' <summary>
        ''' ApagarHorario takes a numeric ID and returns ResultOfBoolean. DesapagarHorario takes the
        ''' same kind of ID.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ApagarHorario", ReplyAction:="*")>  _
        Function ApagarHorario(ByVal ID As Long) As ResultOfBoolean
        
        ''' <summary>
        ''' ApagarHorarioByUtilizador keys on a String external ID sent as externalid. That key
        ''' names the person, unlike the numeric ID in ApagarHorario.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ApagarHorarioByUtilizador", ReplyAction:="*")>  _
        Function ApagarHorarioByUtilizador(ByVal externalid As String) As ResultOfBoolean
        
        ''' <summary>
        ''' DesapagarHorario takes the same Long ID as ApagarHorario. Calling it after an
        ''' ApagarHorario call with the same value addresses the same record key.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/DesapagarHorario", ReplyAction:="*")>  _
        Function DesapagarHorario(ByVal ID As Long) As ResultOfBoolean
        
        ''' <summary>
        ''' GetDocumentosSubsidiadosByDatas names its bounds inicio and fim, not dataInicio and
        ''' dataFim. Those shorter names are the elements the server reads.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetDocumentosSubsidiadosByDatas", ReplyAction:="*")>  _
        Function GetDocumentosSubsidiadosByDatas(ByVal inicio As Date, ByVal fim As Date) As WSDocumento()
        
        ''' <summary>
        ''' GetFechoCaixaByDatasPosto takes two Date bounds, then a Long PostoID. An unset PostoID
        ''' goes out as 0.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetFechoCaixaByDatasPosto", ReplyAction:="*")>  _
        Function GetFechoCaixaByDatasPosto(ByVal inicio As Date, ByVal fim As Date, ByVal PostoID As Long) As WSFechoCaixa()
        
        ''' <summary>
        ''' tipoConta is written by member name, so only values defined in ContaTipos can be sent.
        ''' An undefined numeric value makes serialization throw on the client. DataInicio and
        ''' DataFim are Date values, so they always carry a time of day as well as a day.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetMovimentos", ReplyAction:="*")>  _
        Function GetMovimentos(ByVal UtilizadorID As Long, ByVal tipoConta As ContaTipos, ByVal DataInicio As Date, ByVal DataFim As Date) As WSMovimento()
        
        ''' <summary>
        ''' GetRefeicoes takes UtilizadorID, then two Date bounds. It returns WSRefeicao arrays.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetRefeicoes", ReplyAction:="*")>  _
        Function GetRefeicoes(ByVal UtilizadorID As Long, ByVal DataInicio As Date, ByVal DataFim As Date) As WSRefeicao()
        
        ''' <summary>
        ''' GetRefeicoes2 takes a single Date named Data, not a range. Its time part is sent too,
        ''' even where only the day may be intended.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetRefeicoes2", ReplyAction:="*")>  _
        Function GetRefeicoes2(ByVal Data As Date) As WSRefeicao()
        
        ''' <summary>
        ''' GetRefeicoesByDias also takes one Date despite the plural in its name. It returns the
        ''' same WSRefeicao array type as GetRefeicoes2.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetRefeicoesByDias", ReplyAction:="*")>  _
        Function GetRefeicoesByDias(ByVal Data As Date) As WSRefeicao()
        
        ''' <summary>
        ''' GetTotaisRefeicoesByDia returns WSTotaisRefeicao, not the WSTotaisExternalID type used
        ''' by the GetTotais operations.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetTotaisRefeicoesByDia", ReplyAction:="*")>  _
        Function GetTotaisRefeicoesByDia(ByVal Data As Date) As WSTotaisRefeicao()
        
        ''' <summary>
        ''' GetByDatesEscalaoCiclo takes one Date followed by idEscalao and idCiclo, two adjacent
        ''' Longs. Passing them in the wrong order compiles and queries with the keys exchanged.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetByDatesEscalaoCiclo", ReplyAction:="*")>  _
        Function GetByDatesEscalaoCiclo(ByVal Data As Date, ByVal idEscalao As Long, ByVal idCiclo As Long) As WSRefeicao()
        
        ''' <summary>
        ''' valor is a Decimal and is written as xs:decimal, so amounts such as 12.35 arrive
        ''' exactly, without binary rounding. SetSaldoManuais, Multa and Venda pass their amounts
        ''' the same way.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SetSaldoSubsidio", ReplyAction:="*")>  _
        Function SetSaldoSubsidio(ByVal UtilizadorID As Long, ByVal valor As Decimal) As ResultOfBoolean
        
        ''' <summary>
        ''' RetornarSaldoSubsidio takes only UtilizadorID and no amount, so the request carries
        ''' nothing but the person key.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/RetornarSaldoSubsidio", ReplyAction:="*")>  _
        Function RetornarSaldoSubsidio(ByVal UtilizadorID As Long) As ResultOfBoolean
        
        ''' <summary>
        ''' SetSaldoManuais has the same shape as SetSaldoSubsidio: a Long UtilizadorID and a
        ''' Decimal valor.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SetSaldoManuais", ReplyAction:="*")>  _
        Function SetSaldoManuais(ByVal UtilizadorID As Long, ByVal valor As Decimal) As ResultOfBoolean
        
        ''' <summary>
        ''' RetornarSaldoManuais is the single-argument partner of SetSaldoManuais. It returns
        ''' ResultOfBoolean.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/RetornarSaldoManuais", ReplyAction:="*")>  _
        Function RetornarSaldoManuais(ByVal UtilizadorID As Long) As ResultOfBoolean
        
        ''' <summary>
        ''' The result is a bare array of Long values, not objects. It can arrive as Nothing, so
        ''' check before use.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/QuemEstaNaEscola", ReplyAction:="*")>  _
        Function QuemEstaNaEscola(ByVal TurmaID As Long) As Long()
        
        ''' <summary>
        ''' These four totals return a Decimal, which is a value type. The caller always receives a
        ''' number and cannot tell an empty day apart from a zero total.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetVendasNormaisByPostoData", ReplyAction:="*")>  _
        Function GetVendasNormaisByPostoData(ByVal PostoID As Long, ByVal data As Date) As Decimal
        
        ''' <summary>
        ''' GetVendasSubsidiadasByPostoData takes the same PostoID and Date pair as the other three
        ''' totals. Only the Action selects which total comes back.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetVendasSubsidiadasByPostoData", ReplyAction:="*")>  _
        Function GetVendasSubsidiadasByPostoData(ByVal PostoID As Long, ByVal data As Date) As Decimal
        
        ''' <summary>
        ''' GetVendasRefeicoesByPostoData returns a Decimal total for one posto and one Date, whose
        ''' time part is sent as well.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetVendasRefeicoesByPostoData", ReplyAction:="*")>  _
        Function GetVendasRefeicoesByPostoData(ByVal PostoID As Long, ByVal data As Date) As Decimal
        
        ''' <summary>
        ''' GetMultasRefeicoesByPostoData completes the four Decimal totals. It has the same
        ''' argument order: PostoID, then data.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetMultasRefeicoesByPostoData", ReplyAction:="*")>  _
        Function GetMultasRefeicoesByPostoData(ByVal PostoID As Long, ByVal data As Date) As Decimal
        
        ''' <summary>
        ''' Multa takes UtilizadorID as a Long, an exact Decimal Valor and a descricao String that
        ''' may be Nothing. The result is ResultOfBoolean.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Multa", ReplyAction:="*")>  _
        Function Multa(ByVal UtilizadorID As Long, ByVal Valor As Decimal, ByVal descricao As String) As ResultOfBoolean
        
        ''' <summary>
        ''' Venda identifies the person by Processo, an Integer, while Multa and the balance
        ''' operations use UtilizadorID, a Long. The two are different keys. Passing a UtilizadorID
        ''' as Processo still compiles when it fits in an Integer, but it addresses by a different
        ''' key.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/Venda", ReplyAction:="*")>  _
        Function Venda(ByVal Processo As Integer, ByVal Valor As Decimal, ByVal descricao As String) As ResultOfBoolean
        
        ''' <summary>
        ''' AddGroupToUser takes UtilizadorID then GrupoID, both Long. Swapping them still compiles.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/AddGroupToUser", ReplyAction:="*")>  _
        Function AddGroupToUser(ByVal UtilizadorID As Long, ByVal GrupoID As Long) As ResultOfBoolean
        
        ''' <summary>
        ''' RemoveGroupFromUser mirrors AddGroupToUser with the same two Longs in the same order.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/RemoveGroupFromUser", ReplyAction:="*")>  _
        Function RemoveGroupFromUser(ByVal UtilizadorID As Long, ByVal GrupoID As Long) As ResultOfBoolean
        
        ''' <summary>
        ''' GetAllAnoWithExternalID is one of three parameterless operations that return WSAno
        ''' arrays, together with GetAllAno and the Without variant.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllAnoWithExternalID", ReplyAction:="*")>  _
        Function GetAllAnoWithExternalID() As WSAno()
        
        ''' <summary>
        ''' GetAllAnoWithoutExternalID has the same signature as the With variant and differs only
        ''' in its Action.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllAnoWithoutExternalID", ReplyAction:="*")>  _
        Function GetAllAnoWithoutExternalID() As WSAno()
        
        ''' <summary>
        ''' GetAllEstablecimento returns WSEstablecimento arrays. Both the method name and the
        ''' Action keep that exact spelling.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllEstablecimento", ReplyAction:="*")>  _
        Function GetAllEstablecimento() As WSEstablecimento()
        
        ''' <summary>
        ''' GetAllCicloWithExternalID returns WSCiclo arrays, the same type as GetAllCiclo.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllCicloWithExternalID", ReplyAction:="*")>  _
        Function GetAllCicloWithExternalID() As WSCiclo()
        
        ''' <summary>
        ''' GetAllCicloWithoutExternalID completes the Ciclo pair. It takes no arguments, so any
        ''' filtering is done by the server operation that its Action selects.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetAllCicloWithoutExternalID", ReplyAction:="*")>  _
        Function GetAllCicloWithoutExternalID() As WSCiclo()
        
        ''' <summary>
        ''' The eighteen arguments are matched by position in the call and by name on the wire, so
        ''' reordering or renaming any of them changes the request the server receives. SaidaLivre,
        ''' SaidaUltimoTempo and SaidaAlmoco are adjacent Booleans, and Ano, TipoEnsino and
        ''' IDMISIEscola are Integers. Swapping two of the same type still compiles, so a transposed
        ''' call is not caught before it reaches the server. CodigoPostal and CodigoPostalExtensao
        ''' are Integers, so leading zeros are lost: a value written as 0123 is sent as 123.
        ''' Processo is an Integer and cannot hold anything above 2,147,483,647.
        ''' </summary>
        <System.ServiceModel.ServiceKnownTypeAttribute(GetType(WSBase)),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true),  _
         System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/SalvarAluno", ReplyAction:="*")>  _
        Function SalvarAluno(ByVal ExternalID As String, ByVal Nome As String, ByVal Processo As Integer, ByVal dataNascimento As Date, ByVal NIF As String, ByVal Sexo As String, ByVal Morada As String, ByVal CodigoPostal As Integer, ByVal CodigoPostalExtensao As Integer, ByVal localidade As String, ByVal SaidaLivre As Boolean, ByVal SaidaUltimoTempo As Boolean, ByVal SaidaAlmoco As Boolean, ByVal IDEscalao As Long, ByVal Ano As Integer, ByVal TipoEnsino As Integer, ByVal NomeTurma As String, ByVal IDMISIEscola As Integer) As Result
        
    End Interface
    
End Namespace
