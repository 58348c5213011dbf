' A SOAP client for a remote web service: each operation has a blocking method and a pair of
' asynchronous methods, followed by the data classes that the XmlSerializer maps to and from the
' service's XML types. The blocking methods call the base Invoke and cast the first element of the
' returned array to the declared type. The asynchronous methods bind a per-operation
' SendOrPostCallback on first use and start InvokeAsync. When the call finishes, that callback
' repackages the base InvokeCompletedEventArgs into a typed Completed event, but only if a handler
' is attached at that moment, so subscribe before starting the call. The data classes hold no
' logic; the XmlInclude attributes on the empty base classes let derived types travel where only a
' base type is declared.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sige3ws
    
    Partial Public Class SIGE3WebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion delegate for the asynchronous form of this operation: Nothing until the first
        ''' asynchronous call, then reused for every later call on this instance. Each sibling field
        ''' below follows the same lazy pattern for its own operation.
        ''' </summary>
        Private GetAllUtilizadorGrupoWithoutExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllHorarioWithExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllHorarioWithoutExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetHorarioByUtilizadorIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetHorarioByExternalIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDatabaseVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCodeVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetAllDocumentosNotExportedOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Raised only from the matching private On...OperationCompleted method. A handler sees the
        ''' result, any error, the cancelled flag and the caller's userState.
        ''' </summary>
        Public Event GetAllUtilizadorGrupoWithoutExternalIDCompleted As GetAllUtilizadorGrupoWithoutExternalIDCompletedEventHandler
        
        Public Event GetAllHorarioWithExternalIDCompleted As GetAllHorarioWithExternalIDCompletedEventHandler
        
        Public Event GetAllHorarioWithoutExternalIDCompleted As GetAllHorarioWithoutExternalIDCompletedEventHandler
        
        Public Event GetHorarioByUtilizadorIDCompleted As GetHorarioByUtilizadorIDCompletedEventHandler
        
        Public Event GetHorarioByExternalIDCompleted As GetHorarioByExternalIDCompletedEventHandler
        
        Public Event GetDatabaseVersionCompleted As GetDatabaseVersionCompletedEventHandler
        
        Public Event GetCodeVersionCompleted As GetCodeVersionCompletedEventHandler
        
        Public Event GetAllDocumentosNotExportedCompleted As GetAllDocumentosNotExportedCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal with wrapped parameters: the request is one element named after the
        ''' operation, holding each argument as a child element, and the reply is unwrapped the same
        ''' way. The first attribute argument is sent as the SOAPAction header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllUtilizadorGrupoWithoutExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllUtilizadorGrupoWithoutExternalID() As WSUtilizadorGrupo()
            ' New Object(-1) {} is a zero-length array, because the upper bound -1 gives no
            ' elements, so the request carries no parameters. The string must match this method's
            ' own name, because Invoke looks the method up by that name to read its SOAP
            ' attributes; renaming one without the other breaks the call. A SOAP fault arrives as
            ' a SoapException that is not caught here.
            Dim results() As Object = Me.Invoke("GetAllUtilizadorGrupoWithoutExternalID", New Object(-1) {})
            ' In wrapped style the return value is element 0 of the results array. A Nothing there
            ' passes through CType unchanged, so callers should check for Nothing before they
            ' iterate the array.
            Return CType(results(0),WSUtilizadorGrupo())
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so a completion handler cannot tell concurrent calls of
        ''' this operation apart by UserState.
        ''' </summary>
        Public Overloads Sub GetAllUtilizadorGrupoWithoutExternalIDAsync()
            Me.GetAllUtilizadorGrupoWithoutExternalIDAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync returns at once. The callback is created only once and then shared, so any
        ''' number of calls reuse one delegate instance. Completion is posted through the
        ''' event-based async pattern's captured context, so with a UI context the Completed event
        ''' runs on the calling thread.
        ''' </summary>
        Public Overloads Sub GetAllUtilizadorGrupoWithoutExternalIDAsync(ByVal userState As Object)
            If (Me.GetAllUtilizadorGrupoWithoutExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllUtilizadorGrupoWithoutExternalIDOperationCompleted = AddressOf Me.OnGetAllUtilizadorGrupoWithoutExternalIDOperationCompleted
            End If
            ' The empty argument array has to match the blocking method's parameter list, because
            ' both forms map onto the same operation name.
            Me.InvokeAsync("GetAllUtilizadorGrupoWithoutExternalID", New Object(-1) {}, Me.GetAllUtilizadorGrupoWithoutExternalIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' arg is always the base InvokeCompletedEventArgs, so the CType cannot fail. With no
        ''' subscriber the outcome is dropped silently, and that includes any Error. The test reads
        ''' the hidden backing field that VB declares for every event, named after the event with an
        ''' Event suffix.
        ''' </summary>
        Private Sub OnGetAllUtilizadorGrupoWithoutExternalIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAllUtilizadorGrupoWithoutExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results array, Error, Cancelled and UserState are handed to the typed args
                ' unchanged. Reading the typed value is left to that args class.
                RaiseEvent GetAllUtilizadorGrupoWithoutExternalIDCompleted(Me, New GetAllUtilizadorGrupoWithoutExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same document/literal wrapped binding as the first operation, for an operation that
        ''' returns an array of WSHorario.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllHorarioWithExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllHorarioWithExternalID() As WSHorario()
            ' No parameters. The operation name string must equal the method name for the lookup
            ' inside Invoke to succeed.
            Dim results() As Object = Me.Invoke("GetAllHorarioWithExternalID", New Object(-1) {})
            ' The result is cast straight to a WSHorario array. Nothing comes back unchanged if
            ' the reply held no value.
            Return CType(results(0),WSHorario())
        End Function
        
        ''' <summary>
        ''' The userState-less form of the asynchronous call.
        ''' </summary>
        Public Overloads Sub GetAllHorarioWithExternalIDAsync()
            Me.GetAllHorarioWithExternalIDAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate is bound lazily exactly as for the other operations; the same instance
        ''' serves every later call.
        ''' </summary>
        Public Overloads Sub GetAllHorarioWithExternalIDAsync(ByVal userState As Object)
            If (Me.GetAllHorarioWithExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllHorarioWithExternalIDOperationCompleted = AddressOf Me.OnGetAllHorarioWithExternalIDOperationCompleted
            End If
            Me.InvokeAsync("GetAllHorarioWithExternalID", New Object(-1) {}, Me.GetAllHorarioWithExternalIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises the typed event only when at least one handler is registered at completion time.
        ''' </summary>
        Private Sub OnGetAllHorarioWithExternalIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAllHorarioWithExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAllHorarioWithExternalIDCompleted(Me, New GetAllHorarioWithExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A sibling of the previous operation with the same return type but a different operation
        ''' name, so it is a separate SOAP action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllHorarioWithoutExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllHorarioWithoutExternalID() As WSHorario()
            ' The two WSHorario operations differ only in the name string sent here; the argument
            ' array is empty for both.
            Dim results() As Object = Me.Invoke("GetAllHorarioWithoutExternalID", New Object(-1) {})
            Return CType(results(0),WSHorario())
        End Function
        
        Public Overloads Sub GetAllHorarioWithoutExternalIDAsync()
            Me.GetAllHorarioWithoutExternalIDAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Uses its own completion field, so events for the two WSHorario operations never cross.
        ''' </summary>
        Public Overloads Sub GetAllHorarioWithoutExternalIDAsync(ByVal userState As Object)
            If (Me.GetAllHorarioWithoutExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllHorarioWithoutExternalIDOperationCompleted = AddressOf Me.OnGetAllHorarioWithoutExternalIDOperationCompleted
            End If
            Me.InvokeAsync("GetAllHorarioWithoutExternalID", New Object(-1) {}, Me.GetAllHorarioWithoutExternalIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the base completion args into the args type for this operation's event.
        ''' </summary>
        Private Sub OnGetAllHorarioWithoutExternalIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAllHorarioWithoutExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAllHorarioWithoutExternalIDCompleted(Me, New GetAllHorarioWithoutExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The only operation in this group with a Long parameter. Its element name in the request
        ''' comes from the parameter name, utilizadorID.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetHorarioByUtilizadorID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHorarioByUtilizadorID(ByVal utilizadorID As Long) As WSHorario()
            ' The Long is boxed into a one-element array. The position in the array must match the
            ' parameter order of this method's signature, because Invoke pairs values with
            ' parameters by position.
            Dim results() As Object = Me.Invoke("GetHorarioByUtilizadorID", New Object() {utilizadorID})
            Return CType(results(0),WSHorario())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as userState; the ID is passed through unchanged.
        ''' </summary>
        Public Overloads Sub GetHorarioByUtilizadorIDAsync(ByVal utilizadorID As Long)
            Me.GetHorarioByUtilizadorIDAsync(utilizadorID, Nothing)
        End Sub
        
        ''' <summary>
        ''' The argument array built here must mirror the one in the blocking form; a mismatch in
        ''' count or order would serialize the wrong request.
        ''' </summary>
        Public Overloads Sub GetHorarioByUtilizadorIDAsync(ByVal utilizadorID As Long, ByVal userState As Object)
            If (Me.GetHorarioByUtilizadorIDOperationCompleted Is Nothing) Then
                Me.GetHorarioByUtilizadorIDOperationCompleted = AddressOf Me.OnGetHorarioByUtilizadorIDOperationCompleted
            End If
            Me.InvokeAsync("GetHorarioByUtilizadorID", New Object() {utilizadorID}, Me.GetHorarioByUtilizadorIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Handler presence is checked here, after the call, not when the call starts.
        ''' </summary>
        Private Sub OnGetHorarioByUtilizadorIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetHorarioByUtilizadorIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetHorarioByUtilizadorIDCompleted(Me, New GetHorarioByUtilizadorIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a String key instead of a Long, and returns the same WSHorario array shape as the
        ''' other schedule lookups.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetHorarioByExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHorarioByExternalID(ByVal externalID As String) As WSHorario()
            ' The string is placed as the single request argument. A Nothing string is handed to
            ' the serializer as is, with no check in this method.
            Dim results() As Object = Me.Invoke("GetHorarioByExternalID", New Object() {externalID})
            Return CType(results(0),WSHorario())
        End Function
        
        Public Overloads Sub GetHorarioByExternalIDAsync(ByVal externalID As String)
            Me.GetHorarioByExternalIDAsync(externalID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches its own delegate, separate from the Long-keyed lookup, so both can be outstanding
        ''' at once without sharing a callback.
        ''' </summary>
        Public Overloads Sub GetHorarioByExternalIDAsync(ByVal externalID As String, ByVal userState As Object)
            If (Me.GetHorarioByExternalIDOperationCompleted Is Nothing) Then
                Me.GetHorarioByExternalIDOperationCompleted = AddressOf Me.OnGetHorarioByExternalIDOperationCompleted
            End If
            Me.InvokeAsync("GetHorarioByExternalID", New Object() {externalID}, Me.GetHorarioByExternalIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Repackages the base args into this operation's typed args.
        ''' </summary>
        Private Sub OnGetHorarioByExternalIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetHorarioByExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetHorarioByExternalIDCompleted(Me, New GetHorarioByExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a single String instead of an array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDatabaseVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDatabaseVersion() As String
            ' No parameters; element 0 holds the returned string.
            Dim results() As Object = Me.Invoke("GetDatabaseVersion", New Object(-1) {})
            ' CType on a String is only a conversion check. A missing value gives Nothing, not an
            ' empty string.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetDatabaseVersionAsync()
            Me.GetDatabaseVersionAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' The same lazy-bind-then-InvokeAsync sequence as every other asynchronous method in this
        ''' class.
        ''' </summary>
        Public Overloads Sub GetDatabaseVersionAsync(ByVal userState As Object)
            If (Me.GetDatabaseVersionOperationCompleted Is Nothing) Then
                Me.GetDatabaseVersionOperationCompleted = AddressOf Me.OnGetDatabaseVersionOperationCompleted
            End If
            Me.InvokeAsync("GetDatabaseVersion", New Object(-1) {}, Me.GetDatabaseVersionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The result string reaches handlers only through the typed args built here.
        ''' </summary>
        Private Sub OnGetDatabaseVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDatabaseVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDatabaseVersionCompleted(Me, New GetDatabaseVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' A parameterless operation that also returns a String, with its own SOAP action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCodeVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCodeVersion() As String
            ' Identical in shape to the previous operation; only the operation name differs.
            Dim results() As Object = Me.Invoke("GetCodeVersion", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCodeVersionAsync()
            Me.GetCodeVersionAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Binds OnGetCodeVersionOperationCompleted on first use, then starts the call.
        ''' </summary>
        Public Overloads Sub GetCodeVersionAsync(ByVal userState As Object)
            If (Me.GetCodeVersionOperationCompleted Is Nothing) Then
                Me.GetCodeVersionOperationCompleted = AddressOf Me.OnGetCodeVersionOperationCompleted
            End If
            Me.InvokeAsync("GetCodeVersion", New Object(-1) {}, Me.GetCodeVersionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' With no subscriber the returned string is discarded.
        ''' </summary>
        Private Sub OnGetCodeVersionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCodeVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCodeVersionCompleted(Me, New GetCodeVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The widest operation here: two Date values and two Long values, all sent as child
        ''' elements of the wrapped request, named after the parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllDocumentosNotExported", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllDocumentosNotExported(ByVal dataInicio As Date, ByVal dataFim As Date, ByVal UtilizadorID As Long, ByVal TerceiroID As Long) As WSDocumento()
            ' Array order dataInicio, dataFim, UtilizadorID, TerceiroID must match the method
            ' signature. Swapping the two dates or the two IDs would still compile and serialize,
            ' but would send the values under the wrong element names.
            Dim results() As Object = Me.Invoke("GetAllDocumentosNotExported", New Object() {dataInicio, dataFim, UtilizadorID, TerceiroID})
            ' The reply is cast to a WSDocumento array; an absent value yields Nothing.
            Return CType(results(0),WSDocumento())
        End Function
        
        ''' <summary>
        ''' Forwards all four values in the same order, with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetAllDocumentosNotExportedAsync(ByVal dataInicio As Date, ByVal dataFim As Date, ByVal UtilizadorID As Long, ByVal TerceiroID As Long)
            Me.GetAllDocumentosNotExportedAsync(dataInicio, dataFim, UtilizadorID, TerceiroID, Nothing)
        End Sub
        
        ''' <summary>
        ''' The array built here repeats the blocking form's order exactly; both must change
        ''' together if the signature changes.
        ''' </summary>
        Public Overloads Sub GetAllDocumentosNotExportedAsync(ByVal dataInicio As Date, ByVal dataFim As Date, ByVal UtilizadorID As Long, ByVal TerceiroID As Long, ByVal userState As Object)
            If (Me.GetAllDocumentosNotExportedOperationCompleted Is Nothing) Then
                Me.GetAllDocumentosNotExportedOperationCompleted = AddressOf Me.OnGetAllDocumentosNotExportedOperationCompleted
            End If
            Me.InvokeAsync("GetAllDocumentosNotExported", New Object() {dataInicio, dataFim, UtilizadorID, TerceiroID}, Me.GetAllDocumentosNotExportedOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Error, Cancelled and UserState come from the base args, so a failed call still raises
        ''' the event, carrying a non-Nothing Error.
        ''' </summary>
        Private Sub OnGetAllDocumentosNotExportedOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAllDocumentosNotExportedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAllDocumentosNotExportedCompleted(Me, New GetAllDocumentosNotExportedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base member with a direct pass-through, so cancellation behaves as the base
        ''' protocol defines. A pending call started with the same userState completes with
        ''' Cancelled set to True, and its handler still runs if one is attached.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only when the host compares equal to localhost ignoring case and the port
        ''' is 1024 or higher. For example, host LOCALHOST on port 8080 gives True, while localhost
        ''' on the default HTTP port 80 gives False. A Nothing url returns False before any parsing.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New Uri throws UriFormatException for a relative or malformed string, and this
            ' method does not catch it.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' A product record as exchanged with the service. XmlSerializer fills each property from the
    ''' element of the same name, and a property whose element is missing keeps its type default:
    ''' Nothing, 0 or False. It descends through UpdatableEntityOfProduto, which WSBase lists among
    ''' its included types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSProduto
        Inherits UpdatableEntityOfProduto
        
        Private nomeField As String
        
        Private tipoField As ProdutoTipos
        
        Private contaParaIRSField As Boolean
        
        Private podeVenderField As Boolean
        
        Private precoVariavelField As Boolean
        
        ''' <summary>
        ''' Held separately from precoField; nothing in this class derives one price from the other
        ''' or from ivaTaxaField, so whoever sets them must keep them consistent.
        ''' </summary>
        Private precoComIvaField As Decimal
        
        ''' <summary>
        ''' Double, unlike the Decimal prices, so arithmetic that combines this rate with a price
        ''' needs an explicit conversion in VB.
        ''' </summary>
        Private ivaTaxaField As Double
        
        Private codigoField As String
        
        Private precoField As Decimal
        
        ''' <summary>
        ''' A flag only; no code here reads it to adjust either price.
        ''' </summary>
        Private ivaIncluidoField As Boolean
        
        Private controlaStockField As Boolean
        
        Private isCompostoField As Boolean
        
        ''' <summary>
        ''' Nothing when the reply has no group elements, not an empty array, so iterate with a
        ''' Nothing check.
        ''' </summary>
        Private gruposField() As WSProdutoGrupo
        
        ''' <summary>
        ''' Self-referential: a product can contain products, and the serializer nests them to
        ''' whatever depth the XML has. Code that walks this array recursively must handle Nothing
        ''' at each level.
        ''' </summary>
        Private componentesField() As WSProduto
        
        ''' <summary>
        ''' Double, so fractional stock quantities are representable. Nothing here ties it to
        ''' controlaStockField.
        ''' </summary>
        Private stockField As Double
        
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
        
        Public Property Tipo() As ProdutoTipos
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
            End Set
        End Property
        
        Public Property ContaParaIRS() As Boolean
            Get
                Return Me.contaParaIRSField
            End Get
            Set
                Me.contaParaIRSField = value
            End Set
        End Property
        
        Public Property PodeVender() As Boolean
            Get
                Return Me.podeVenderField
            End Get
            Set
                Me.podeVenderField = value
            End Set
        End Property
        
        Public Property PrecoVariavel() As Boolean
            Get
                Return Me.precoVariavelField
            End Get
            Set
                Me.precoVariavelField = value
            End Set
        End Property
        
        Public Property PrecoComIva() As Decimal
            Get
                Return Me.precoComIvaField
            End Get
            Set
                Me.precoComIvaField = value
            End Set
        End Property
        
        Public Property IvaTaxa() As Double
            Get
                Return Me.ivaTaxaField
            End Get
            Set
                Me.ivaTaxaField = value
            End Set
        End Property
        
        Public Property Codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property
        
        Public Property Preco() As Decimal
            Get
                Return Me.precoField
            End Get
            Set
                Me.precoField = value
            End Set
        End Property
        
        Public Property IvaIncluido() As Boolean
            Get
                Return Me.ivaIncluidoField
            End Get
            Set
                Me.ivaIncluidoField = value
            End Set
        End Property
        
        Public Property ControlaStock() As Boolean
            Get
                Return Me.controlaStockField
            End Get
            Set
                Me.controlaStockField = value
            End Set
        End Property
        
        Public Property IsComposto() As Boolean
            Get
                Return Me.isCompostoField
            End Get
            Set
                Me.isCompostoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Replacing the array swaps the reference held by this object; no copy is made here.
        ''' </summary>
        Public Property Grupos() As WSProdutoGrupo()
            Get
                Return Me.gruposField
            End Get
            Set
                Me.gruposField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same reference semantics as Grupos; the getter hands out the stored array itself, so
        ''' changes to its elements are visible through this object.
        ''' </summary>
        Public Property Componentes() As WSProduto()
            Get
                Return Me.componentesField
            End Get
            Set
                Me.componentesField = value
            End Set
        End Property
        
        Public Property Stock() As Double
            Get
                Return Me.stockField
            End Get
            Set
                Me.stockField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A product group with a Long ID and a name. Its chain to WSBase runs through
    ''' EntityWrapperOfProdutoGrupo.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSProdutoGrupo
        Inherits EntityWrapperOfProdutoGrupo
        
        Private nomeField As String
        
        Private idField As Long
        
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
        
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Has no members; it exists so that the serializer accepts a WSProdutoGrupo, marked with
    ''' xsi:type, wherever this wrapper type is declared.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSProdutoGrupo))>  _
    Public Class EntityWrapperOfProdutoGrupo
        Inherits WSBase
    End Class
    
    ''' <summary>
    ''' Holds no data. Its XmlInclude list registers every data type derived from it, so a member
    ''' declared as WSBase can be read or written as any of them. A new subclass must be added to
    ''' this list as well; otherwise XmlSerializer throws InvalidOperationException when it meets
    ''' the unregistered type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfHorario)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSProduto)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfProduto)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfProduto)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSProdutoGrupo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfProdutoGrupo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSProdutoIO)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfProdutoIO)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSAno)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfAno)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfAno)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSDisciplina)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfDisciplina)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfDisciplina)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSEscalao)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfdbEscalao)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfdbEscalao)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSHorario)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfHorario)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSRegimeEnsino)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfDocumentoLinha)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSSimpleUser)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfUtilizador)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfUtilizador)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSUtilizadorGrupo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfUtilizadorGrupo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfUtilizadorGrupo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSTurma)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfTurma)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfTurma)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSCiclo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfTurmaCiclo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfTurmaCiclo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSUtilizador)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfRegimeEnsino)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSMovimento)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfPlanoCC)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSRefeicao)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfIRefeicao)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSDocumento)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfDocumento)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSTerceiro)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EntityWrapperOfTerceiro)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSDocumentoLinha))>  _
    Public MustInherit Class WSBase
    End Class
    
    ''' <summary>
    ''' A result envelope: Message, an Ok flag and a Boolean Value, which stay independent. Nothing
    ''' in the class forces Value to be meaningful only when Ok is True, so callers must check Ok
    ''' themselves.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class ResultOfBoolean
        
        ''' <summary>
        ''' Nothing when the reply omits the message element.
        ''' </summary>
        Private messageField As String
        
        Private okField As Boolean
        
        Private valueField As Boolean
        
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        Public Property Ok() As Boolean
            Get
                Return Me.okField
            End Get
            Set
                Me.okField = value
            End Set
        End Property
        
        Public Property Value() As Boolean
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The same envelope shape as ResultOfBoolean, with a Long Value. When the element is missing,
    ''' Value stays 0, which cannot be told apart from a real zero without Ok.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class ResultOfInt64
        
        Private messageField As String
        
        Private okField As Boolean
        
        Private valueField As Long
        
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        Public Property Ok() As Boolean
            Get
                Return Me.okField
            End Get
            Set
                Me.okField = value
            End Set
        End Property
        
        Public Property Value() As Long
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Declares no properties, so any child elements under it in a reply are ignored by the
    ''' serializer rather than stored.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class Color
    End Class
    
    ''' <summary>
    ''' Has no members; its XmlInclude lets WSDocumentoLinha appear wherever this wrapper type is
    ''' declared.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSDocumentoLinha))>  _
    Public Class EntityWrapperOfDocumentoLinha
        Inherits WSBase
    End Class
    
    ''' <summary>
    ''' A document line record. Its numbers are stored as received, and no member computes one value
    ''' from another.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSDocumentoLinha
        Inherits EntityWrapperOfDocumentoLinha
        
        Private produtoNomeField As String
        
        Private idField As Long
        
        ''' <summary>
        ''' A Double quantity, so fractional amounts round-trip.
        ''' </summary>
        Private quantField As Double
        
        ''' <summary>
        ''' A Decimal held independently of quantField, descontoField and ivaTaxaField. Changing
        ''' those does not update this value.
        ''' </summary>
        Private totalField As Decimal
        
        ''' <summary>
        ''' A Double, in the same numeric type as ivaTaxaField; combining either with the Decimal
        ''' total needs a conversion.
        ''' </summary>
        Private descontoField As Double
        
        Private ivaTaxaField As Double
        
        ''' <summary>
        ''' Enum-typed; an XML value outside the enum's declared names fails deserialization instead
        ''' of being stored.
        ''' </summary>
        Private tipoField As DocumentoLinhaTipos
        
        Private codigoField As String
        
        Public Property ProdutoNome() As String
            Get
                Return Me.produtoNomeField
            End Get
            Set
                Me.produtoNomeField = value
            End Set
        End Property
        
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        Public Property Quant() As Double
            Get
                Return Me.quantField
            End Get
            Set
                Me.quantField = value
            End Set
        End Property
        
        Public Property Total() As Decimal
            Get
                Return Me.totalField
            End Get
            Set
                Me.totalField = value
            End Set
        End Property
        
        Public Property Desconto() As Double
            Get
                Return Me.descontoField
            End Get
            Set
                Me.descontoField = value
            End Set
        End Property
        
        Public Property IvaTaxa() As Double
            Get
                Return Me.ivaTaxaField
            End Get
            Set
                Me.ivaTaxaField = value
            End Set
        End Property
        
        Public Property Tipo() As DocumentoLinhaTipos
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
            End Set
        End Property
        
        Public Property Codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Empty beyond its XmlInclude, which lets WSTerceiro be carried where this wrapper type is
    ''' declared.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSTerceiro))>  _
    Public Class EntityWrapperOfTerceiro
        Inherits WSBase
    End Class
    
    ''' <summary>
    ''' A record holding only an enum Tipo and a Nome string, reached through
    ''' EntityWrapperOfTerceiro from WSBase.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSTerceiro
        Inherits EntityWrapperOfTerceiro
        
        ''' <summary>
        ''' Defaults to the enum's zero value when the element is absent.
        ''' </summary>
        Private tipoField As TerceiroTipos
        
        Private nomeField As String
        
        Public Property Tipo() As TerceiroTipos
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
            End Set
        End Property
        
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Has no members; its XmlInclude lets a WSDocumento, as returned by
    ''' GetAllDocumentosNotExported, be serialized where only this wrapper type is declared.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSDocumento))>  _
    Public Class EntityWrapperOfDocumento
        Inherits WSBase
    End Class
    
End Namespace
