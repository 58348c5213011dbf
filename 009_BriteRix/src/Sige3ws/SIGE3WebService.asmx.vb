' Calls a remote SOAP web service from the client side and exposes each remote operation in three
' ways. A blocking method sends the request and casts the first returned value to an array of
' typed records, or to a DataSet for the Ds-prefixed operations. A pair of Async overloads starts
' the same request in the background. A private completion handler turns the base class's generic
' completion arguments into an operation-specific event. Each Async overload stores its callback
' delegate in a per-operation member on first use, and every shown operation takes no parameters,
' so each request body holds only the wrapper element.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web
Imports System
Imports System.Xml.Serialization

Namespace Sige3ws
    
    Partial Public Class SIGE3WebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Runs when a background GetAllAno request finishes; arg carries the result array, any
        ''' error, the cancel flag and the caller's userState as gathered by the base class.
        ''' </summary>
        Private Sub OnGetAllAnoOperationCompleted(ByVal arg As Object)
            ' GetAllAnoCompletedEvent is the delegate Visual Basic keeps behind the
            ' GetAllAnoCompleted event and is Nothing while no handler is attached, in which case
            ' the result, including any error, is dropped without notice.
            If (Not (Me.GetAllAnoCompletedEvent) Is Nothing) Then
                ' InvokeAsync passes this type to its callback; handing this method any other
                ' object would make CType throw InvalidCastException.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four values are copied into a typed args object so subscribers get the
                ' GetAllAno result with its own type instead of casting Results(0) themselves.
                RaiseEvent GetAllAnoCompleted(Me, New GetAllAnoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The attribute gives the base class the SOAP action header and the request and response
        ''' namespaces; Literal use with Wrapped style means the body is one element named after the
        ''' operation, and these values must match the server or the call faults.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllProduto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllProduto() As WSProduto()
            ' Invoke looks up the attributed method by this name string, so it must match the
            ' method name exactly; New Object(-1) {} has upper bound -1, so its length is -1 + 1 =
            ' 0, matching an operation with no parameters, and the call blocks until the reply
            ' arrives.
            Dim results() As Object = Me.Invoke("GetAllProduto", New Object(-1) {})
            ' results holds the return value first, followed by any ByRef values; there are none
            ' here, so index 0 is the only entry and is cast to the WSProduto array.
            Return CType(results(0),WSProduto())
        End Function
        
        ''' <summary>
        ''' Starts the call with Nothing as user state, so the completion event's UserState is
        ''' Nothing and two overlapping calls cannot be told apart through it.
        ''' </summary>
        Public Overloads Sub GetAllProdutoAsync()
            ' Delegates to the other overload so both share one code path.
            Me.GetAllProdutoAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once without waiting; the outcome is delivered later through
        ''' GetAllProdutoCompleted, which needs a handler attached before the reply comes back.
        ''' </summary>
        Public Overloads Sub GetAllProdutoAsync(ByVal userState As Object)
            ' The callback delegate is created on first use and kept in the member, so later calls
            ' reuse the same instance.
            If (Me.GetAllProdutoOperationCompleted Is Nothing) Then
                Me.GetAllProdutoOperationCompleted = AddressOf Me.OnGetAllProdutoOperationCompleted
            End If
            ' InvokeAsync sends the request in the background and posts the callback through the
            ' synchronization context current at this call, so on a UI thread the handler runs
            ' back on that thread; userState travels with the request and is also the key
            ' CancelAsync takes.
            Me.InvokeAsync("GetAllProduto", New Object(-1) {}, Me.GetAllProdutoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for GetAllProduto; it does nothing beyond forwarding to the event,
        ''' so any error in the call surfaces only through the event args.
        ''' </summary>
        Private Sub OnGetAllProdutoOperationCompleted(ByVal arg As Object)
            ' Skipping the raise when no one subscribes avoids building an args object nobody
            ' reads.
            If (Not (Me.GetAllProdutoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' invokeArgs.Error is set instead of an exception being thrown here, so a failed
                ' remote call reaches subscribers as data rather than stopping this callback.
                RaiseEvent GetAllProdutoCompleted(Me, New GetAllProdutoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same binding settings as the other operations, differing only in the action and element
        ''' name GetAllCiclo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllCiclo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllCiclo() As WSCiclo()
            ' The string passed to Invoke selects both the SOAP action and the expected response
            ' element, so renaming this method without updating the string breaks the call.
            Dim results() As Object = Me.Invoke("GetAllCiclo", New Object(-1) {})
            ' The cast assumes the deserializer produced a WSCiclo array; the attribute and
            ' declared return type drive what the deserializer builds.
            Return CType(results(0),WSCiclo())
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state.
        ''' </summary>
        Public Overloads Sub GetAllCicloAsync()
            Me.GetAllCicloAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts GetAllCiclo in the background; the caller learns the outcome only by subscribing
        ''' to GetAllCicloCompleted.
        ''' </summary>
        Public Overloads Sub GetAllCicloAsync(ByVal userState As Object)
            ' First call stores the handler delegate; each later call skips this branch.
            If (Me.GetAllCicloOperationCompleted Is Nothing) Then
                Me.GetAllCicloOperationCompleted = AddressOf Me.OnGetAllCicloOperationCompleted
            End If
            ' An empty argument array is sent because the operation takes no input.
            Me.InvokeAsync("GetAllCiclo", New Object(-1) {}, Me.GetAllCicloOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked through the delegate cached by GetAllCicloAsync once the background request
        ''' ends, whether it succeeded, failed or was cancelled.
        ''' </summary>
        Private Sub OnGetAllCicloOperationCompleted(ByVal arg As Object)
            ' Checks the hidden event delegate rather than the event itself, since Visual Basic
            ' does not allow comparing an event to Nothing directly.
            If (Not (Me.GetAllCicloCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled is true when the call was stopped through CancelAsync with the
                ' matching userState.
                RaiseEvent GetAllCicloCompleted(Me, New GetAllCicloCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' SOAP binding for GetAllRegimeEnsino, matching the pattern used by every other operation
        ''' here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllRegimeEnsino", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllRegimeEnsino() As WSRegimeEnsino()
            ' Blocks the calling thread for the whole round trip; use the Async overloads to avoid
            ' freezing a UI thread.
            Dim results() As Object = Me.Invoke("GetAllRegimeEnsino", New Object(-1) {})
            ' Index 0 is the return value because the operation declares no ByRef parameters.
            Return CType(results(0),WSRegimeEnsino())
        End Function
        
        ''' <summary>
        ''' Shortcut overload with no user state.
        ''' </summary>
        Public Overloads Sub GetAllRegimeEnsinoAsync()
            Me.GetAllRegimeEnsinoAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking form of GetAllRegimeEnsino; results come back through
        ''' GetAllRegimeEnsinoCompleted.
        ''' </summary>
        Public Overloads Sub GetAllRegimeEnsinoAsync(ByVal userState As Object)
            ' Lazily creates the shared callback so only one delegate per operation exists for
            ' this client instance.
            If (Me.GetAllRegimeEnsinoOperationCompleted Is Nothing) Then
                Me.GetAllRegimeEnsinoOperationCompleted = AddressOf Me.OnGetAllRegimeEnsinoOperationCompleted
            End If
            ' The callback delegate passed here is what the base class calls when the request
            ' completes.
            Me.InvokeAsync("GetAllRegimeEnsino", New Object(-1) {}, Me.GetAllRegimeEnsinoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the generic completion data into GetAllRegimeEnsinoCompletedEventArgs for
        ''' subscribers.
        ''' </summary>
        Private Sub OnGetAllRegimeEnsinoOperationCompleted(ByVal arg As Object)
            ' With no subscribers the completed result is discarded.
            If (Not (Me.GetAllRegimeEnsinoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Me is passed as sender so handlers shared by several client instances can tell
                ' which one finished.
                RaiseEvent GetAllRegimeEnsinoCompleted(Me, New GetAllRegimeEnsinoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' SOAP action and namespace binding for GetAllDisciplina.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllDisciplina", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllDisciplina() As WSDisciplina()
            ' Runs synchronously; a SOAP fault from the server comes back as a thrown
            ' SoapException rather than a return value.
            Dim results() As Object = Me.Invoke("GetAllDisciplina", New Object(-1) {})
            ' Casts the single returned value to a WSDisciplina array.
            Return CType(results(0),WSDisciplina())
        End Function
        
        ''' <summary>
        ''' Passes Nothing so the caller need not supply state.
        ''' </summary>
        Public Overloads Sub GetAllDisciplinaAsync()
            Me.GetAllDisciplinaAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts GetAllDisciplina without waiting for the reply.
        ''' </summary>
        Public Overloads Sub GetAllDisciplinaAsync(ByVal userState As Object)
            ' Delegate caching keeps repeated calls from allocating new callbacks.
            If (Me.GetAllDisciplinaOperationCompleted Is Nothing) Then
                Me.GetAllDisciplinaOperationCompleted = AddressOf Me.OnGetAllDisciplinaOperationCompleted
            End If
            ' Returns immediately after queuing the request; userState is handed back unchanged in
            ' the completion args.
            Me.InvokeAsync("GetAllDisciplina", New Object(-1) {}, Me.GetAllDisciplinaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for GetAllDisciplina, reached only through the delegate stored by
        ''' the Async overload.
        ''' </summary>
        Private Sub OnGetAllDisciplinaOperationCompleted(ByVal arg As Object)
            ' No event handler means nothing is raised and the outcome is lost.
            If (Not (Me.GetAllDisciplinaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the four completion values so handlers receive a typed result.
                RaiseEvent GetAllDisciplinaCompleted(Me, New GetAllDisciplinaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for GetAllEscalao; the request element and action both use this operation name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllEscalao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllEscalao() As WSEscalao()
            ' Sends the no-argument request and waits for the response.
            Dim results() As Object = Me.Invoke("GetAllEscalao", New Object(-1) {})
            ' The returned object is treated as a WSEscalao array.
            Return CType(results(0),WSEscalao())
        End Function
        
        ''' <summary>
        ''' Overload without user state, forwarding Nothing.
        ''' </summary>
        Public Overloads Sub GetAllEscalaoAsync()
            Me.GetAllEscalaoAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Background form of GetAllEscalao; attach GetAllEscalaoCompleted before calling to
        ''' receive the result.
        ''' </summary>
        Public Overloads Sub GetAllEscalaoAsync(ByVal userState As Object)
            ' Stores the callback only the first time.
            If (Me.GetAllEscalaoOperationCompleted Is Nothing) Then
                Me.GetAllEscalaoOperationCompleted = AddressOf Me.OnGetAllEscalaoOperationCompleted
            End If
            ' userState lets one handler sort out several overlapping GetAllEscalao calls.
            Me.InvokeAsync("GetAllEscalao", New Object(-1) {}, Me.GetAllEscalaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raised path for a finished GetAllEscalao request.
        ''' </summary>
        Private Sub OnGetAllEscalaoOperationCompleted(ByVal arg As Object)
            ' Stops here when nobody listens to GetAllEscalaoCompleted.
            If (Not (Me.GetAllEscalaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are forwarded as they are, alongside the results
                ' array.
                RaiseEvent GetAllEscalaoCompleted(Me, New GetAllEscalaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for GetAllHorario, identical in form to the other operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllHorario", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllHorario() As WSHorario()
            ' Synchronous round trip with an empty parameter list.
            Dim results() As Object = Me.Invoke("GetAllHorario", New Object(-1) {})
            ' First and only result entry, cast to a WSHorario array.
            Return CType(results(0),WSHorario())
        End Function
        
        ''' <summary>
        ''' Calls the main overload with Nothing.
        ''' </summary>
        Public Overloads Sub GetAllHorarioAsync()
            Me.GetAllHorarioAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts GetAllHorario asynchronously and returns straight away.
        ''' </summary>
        Public Overloads Sub GetAllHorarioAsync(ByVal userState As Object)
            ' Caches the completion delegate for reuse on later calls.
            If (Me.GetAllHorarioOperationCompleted Is Nothing) Then
                Me.GetAllHorarioOperationCompleted = AddressOf Me.OnGetAllHorarioOperationCompleted
            End If
            ' The completion callback runs on the context captured when this line executes.
            Me.InvokeAsync("GetAllHorario", New Object(-1) {}, Me.GetAllHorarioOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Callback for GetAllHorario that forwards the outcome to the public event.
        ''' </summary>
        Private Sub OnGetAllHorarioOperationCompleted(ByVal arg As Object)
            ' Only raises the event when a handler exists.
            If (Not (Me.GetAllHorarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers read the typed result from GetAllHorarioCompletedEventArgs instead of
                ' the raw object array.
                RaiseEvent GetAllHorarioCompleted(Me, New GetAllHorarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for GetAllTurma.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllTurma", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllTurma() As WSTurma()
            ' Blocks until the GetAllTurma reply arrives.
            Dim results() As Object = Me.Invoke("GetAllTurma", New Object(-1) {})
            ' The response value is cast to a WSTurma array.
            Return CType(results(0),WSTurma())
        End Function
        
        ''' <summary>
        ''' No-state overload forwarding Nothing.
        ''' </summary>
        Public Overloads Sub GetAllTurmaAsync()
            Me.GetAllTurmaAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous GetAllTurma; results come back through GetAllTurmaCompleted.
        ''' </summary>
        Public Overloads Sub GetAllTurmaAsync(ByVal userState As Object)
            ' Delegate is made once and kept.
            If (Me.GetAllTurmaOperationCompleted Is Nothing) Then
                Me.GetAllTurmaOperationCompleted = AddressOf Me.OnGetAllTurmaOperationCompleted
            End If
            ' Passes the cached callback and the caller's userState to the base class.
            Me.InvokeAsync("GetAllTurma", New Object(-1) {}, Me.GetAllTurmaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the finished GetAllTurma call to its event.
        ''' </summary>
        Private Sub OnGetAllTurmaOperationCompleted(ByVal arg As Object)
            ' Skips the raise if no handler is attached.
            If (Not (Me.GetAllTurmaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds the typed event args from the base completion args.
                RaiseEvent GetAllTurmaCompleted(Me, New GetAllTurmaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for GetAllUtilizador.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllUtilizador", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllUtilizador() As WSUtilizador()
            ' Synchronous call with no arguments.
            Dim results() As Object = Me.Invoke("GetAllUtilizador", New Object(-1) {})
            ' Returns the first result as a WSUtilizador array.
            Return CType(results(0),WSUtilizador())
        End Function
        
        ''' <summary>
        ''' Starts GetAllUtilizador with Nothing as state.
        ''' </summary>
        Public Overloads Sub GetAllUtilizadorAsync()
            Me.GetAllUtilizadorAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking GetAllUtilizador; the reply comes back later through the completed event.
        ''' </summary>
        Public Overloads Sub GetAllUtilizadorAsync(ByVal userState As Object)
            ' First use stores the callback, and later calls reuse it.
            If (Me.GetAllUtilizadorOperationCompleted Is Nothing) Then
                Me.GetAllUtilizadorOperationCompleted = AddressOf Me.OnGetAllUtilizadorOperationCompleted
            End If
            ' The request is identified to the base class by this name, which must match the
            ' attributed synchronous method.
            Me.InvokeAsync("GetAllUtilizador", New Object(-1) {}, Me.GetAllUtilizadorOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion forwarding for GetAllUtilizador.
        ''' </summary>
        Private Sub OnGetAllUtilizadorOperationCompleted(ByVal arg As Object)
            ' Nothing is raised without subscribers.
            If (Not (Me.GetAllUtilizadorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Sends the typed args to GetAllUtilizadorCompleted handlers, with Me as sender.
                RaiseEvent GetAllUtilizadorCompleted(Me, New GetAllUtilizadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for GetAllUtilizadorInfo, whose declared result type is a WSSimpleUser array
        ''' rather than WSUtilizador.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllUtilizadorInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllUtilizadorInfo() As WSSimpleUser()
            ' Blocking call with an empty argument list.
            Dim results() As Object = Me.Invoke("GetAllUtilizadorInfo", New Object(-1) {})
            ' Casts to WSSimpleUser; the element type here differs from the one GetAllUtilizador
            ' returns.
            Return CType(results(0),WSSimpleUser())
        End Function
        
        ''' <summary>
        ''' No-state overload.
        ''' </summary>
        Public Overloads Sub GetAllUtilizadorInfoAsync()
            Me.GetAllUtilizadorInfoAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts GetAllUtilizadorInfo without waiting.
        ''' </summary>
        Public Overloads Sub GetAllUtilizadorInfoAsync(ByVal userState As Object)
            ' Lazily creates the shared callback delegate.
            If (Me.GetAllUtilizadorInfoOperationCompleted Is Nothing) Then
                Me.GetAllUtilizadorInfoOperationCompleted = AddressOf Me.OnGetAllUtilizadorInfoOperationCompleted
            End If
            ' Hands the request to the base class with the cached callback.
            Me.InvokeAsync("GetAllUtilizadorInfo", New Object(-1) {}, Me.GetAllUtilizadorInfoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the completed GetAllUtilizadorInfo call to subscribers.
        ''' </summary>
        Private Sub OnGetAllUtilizadorInfoOperationCompleted(ByVal arg As Object)
            ' Returns silently when no handler is attached.
            If (Not (Me.GetAllUtilizadorInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args carry a WSSimpleUser result, the same type the synchronous method
                ' returns.
                RaiseEvent GetAllUtilizadorInfoCompleted(Me, New GetAllUtilizadorInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for GetAllGrupo; its result type is a WSUtilizadorGrupo array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllGrupo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllGrupo() As WSUtilizadorGrupo()
            ' Synchronous GetAllGrupo request.
            Dim results() As Object = Me.Invoke("GetAllGrupo", New Object(-1) {})
            ' Result index 0 is cast to a WSUtilizadorGrupo array.
            Return CType(results(0),WSUtilizadorGrupo())
        End Function
        
        ''' <summary>
        ''' Forwards with Nothing as state.
        ''' </summary>
        Public Overloads Sub GetAllGrupoAsync()
            Me.GetAllGrupoAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous GetAllGrupo.
        ''' </summary>
        Public Overloads Sub GetAllGrupoAsync(ByVal userState As Object)
            ' Callback stored on the first call only.
            If (Me.GetAllGrupoOperationCompleted Is Nothing) Then
                Me.GetAllGrupoOperationCompleted = AddressOf Me.OnGetAllGrupoOperationCompleted
            End If
            ' Queues the request and returns.
            Me.InvokeAsync("GetAllGrupo", New Object(-1) {}, Me.GetAllGrupoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for GetAllGrupo.
        ''' </summary>
        Private Sub OnGetAllGrupoOperationCompleted(ByVal arg As Object)
            ' Skips the event when unsubscribed.
            If (Not (Me.GetAllGrupoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises GetAllGrupoCompleted with typed args.
                RaiseEvent GetAllGrupoCompleted(Me, New GetAllGrupoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for DsGetAllAno, which returns a DataSet instead of a typed array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DsGetAllAno", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DsGetAllAno() As System.Data.DataSet
            ' The DataSet is read back from the XML response, so callers get tables and rows
            ' rather than WS record objects.
            Dim results() As Object = Me.Invoke("DsGetAllAno", New Object(-1) {})
            ' Casts the only returned value to DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' No-state overload for DsGetAllAno.
        ''' </summary>
        Public Overloads Sub DsGetAllAnoAsync()
            Me.DsGetAllAnoAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Background form of DsGetAllAno; the DataSet arrives through DsGetAllAnoCompleted.
        ''' </summary>
        Public Overloads Sub DsGetAllAnoAsync(ByVal userState As Object)
            ' Delegate created once per client instance.
            If (Me.DsGetAllAnoOperationCompleted Is Nothing) Then
                Me.DsGetAllAnoOperationCompleted = AddressOf Me.OnDsGetAllAnoOperationCompleted
            End If
            ' Sends the request with an empty parameter array.
            Me.InvokeAsync("DsGetAllAno", New Object(-1) {}, Me.DsGetAllAnoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion forwarding for DsGetAllAno.
        ''' </summary>
        Private Sub OnDsGetAllAnoOperationCompleted(ByVal arg As Object)
            ' Raises nothing if no handler is attached.
            If (Not (Me.DsGetAllAnoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Typed args expose the DataSet result to handlers.
                RaiseEvent DsGetAllAnoCompleted(Me, New DsGetAllAnoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for DsGetAllCiclo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DsGetAllCiclo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DsGetAllCiclo() As System.Data.DataSet
            ' Blocking call that returns the remote data as a DataSet.
            Dim results() As Object = Me.Invoke("DsGetAllCiclo", New Object(-1) {})
            ' Casts the result to DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards Nothing as state.
        ''' </summary>
        Public Overloads Sub DsGetAllCicloAsync()
            Me.DsGetAllCicloAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous DsGetAllCiclo.
        ''' </summary>
        Public Overloads Sub DsGetAllCicloAsync(ByVal userState As Object)
            ' Caches the completion callback.
            If (Me.DsGetAllCicloOperationCompleted Is Nothing) Then
                Me.DsGetAllCicloOperationCompleted = AddressOf Me.OnDsGetAllCicloOperationCompleted
            End If
            ' Starts the background request.
            Me.InvokeAsync("DsGetAllCiclo", New Object(-1) {}, Me.DsGetAllCicloOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the finished DsGetAllCiclo call.
        ''' </summary>
        Private Sub OnDsGetAllCicloOperationCompleted(ByVal arg As Object)
            ' Checks for subscribers first.
            If (Not (Me.DsGetAllCicloCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises DsGetAllCicloCompleted.
                RaiseEvent DsGetAllCicloCompleted(Me, New DsGetAllCicloCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for DsGetAllDisciplina.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DsGetAllDisciplina", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DsGetAllDisciplina() As System.Data.DataSet
            ' Synchronous call that returns a DataSet.
            Dim results() As Object = Me.Invoke("DsGetAllDisciplina", New Object(-1) {})
            ' Casts index 0 to DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' No-state overload.
        ''' </summary>
        Public Overloads Sub DsGetAllDisciplinaAsync()
            Me.DsGetAllDisciplinaAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking DsGetAllDisciplina.
        ''' </summary>
        Public Overloads Sub DsGetAllDisciplinaAsync(ByVal userState As Object)
            ' Stores the callback on first use.
            If (Me.DsGetAllDisciplinaOperationCompleted Is Nothing) Then
                Me.DsGetAllDisciplinaOperationCompleted = AddressOf Me.OnDsGetAllDisciplinaOperationCompleted
            End If
            ' Queues the request with the caller's state.
            Me.InvokeAsync("DsGetAllDisciplina", New Object(-1) {}, Me.DsGetAllDisciplinaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for DsGetAllDisciplina.
        ''' </summary>
        Private Sub OnDsGetAllDisciplinaOperationCompleted(ByVal arg As Object)
            ' Only raises the event when it is handled.
            If (Not (Me.DsGetAllDisciplinaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the typed args with Me as sender.
                RaiseEvent DsGetAllDisciplinaCompleted(Me, New DsGetAllDisciplinaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for DsGetAllEscalao.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DsGetAllEscalao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DsGetAllEscalao() As System.Data.DataSet
            ' Blocking request that returns a DataSet.
            Dim results() As Object = Me.Invoke("DsGetAllEscalao", New Object(-1) {})
            ' Casts the result to DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards Nothing.
        ''' </summary>
        Public Overloads Sub DsGetAllEscalaoAsync()
            Me.DsGetAllEscalaoAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous DsGetAllEscalao.
        ''' </summary>
        Public Overloads Sub DsGetAllEscalaoAsync(ByVal userState As Object)
            ' Lazily creates the callback.
            If (Me.DsGetAllEscalaoOperationCompleted Is Nothing) Then
                Me.DsGetAllEscalaoOperationCompleted = AddressOf Me.OnDsGetAllEscalaoOperationCompleted
            End If
            ' Starts the request in the background.
            Me.InvokeAsync("DsGetAllEscalao", New Object(-1) {}, Me.DsGetAllEscalaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the finished DsGetAllEscalao call.
        ''' </summary>
        Private Sub OnDsGetAllEscalaoOperationCompleted(ByVal arg As Object)
            ' Skips the raise without handlers.
            If (Not (Me.DsGetAllEscalaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises DsGetAllEscalaoCompleted.
                RaiseEvent DsGetAllEscalaoCompleted(Me, New DsGetAllEscalaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for DsGetAllHorario.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DsGetAllHorario", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DsGetAllHorario() As System.Data.DataSet
            ' Synchronous DataSet request.
            Dim results() As Object = Me.Invoke("DsGetAllHorario", New Object(-1) {})
            ' Casts to DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' No-state overload.
        ''' </summary>
        Public Overloads Sub DsGetAllHorarioAsync()
            Me.DsGetAllHorarioAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Background DsGetAllHorario.
        ''' </summary>
        Public Overloads Sub DsGetAllHorarioAsync(ByVal userState As Object)
            ' Callback is cached after the first call.
            If (Me.DsGetAllHorarioOperationCompleted Is Nothing) Then
                Me.DsGetAllHorarioOperationCompleted = AddressOf Me.OnDsGetAllHorarioOperationCompleted
            End If
            ' Queues the request.
            Me.InvokeAsync("DsGetAllHorario", New Object(-1) {}, Me.DsGetAllHorarioOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for DsGetAllHorario.
        ''' </summary>
        Private Sub OnDsGetAllHorarioOperationCompleted(ByVal arg As Object)
            ' Returns if nobody subscribes.
            If (Not (Me.DsGetAllHorarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises DsGetAllHorarioCompleted with typed args.
                RaiseEvent DsGetAllHorarioCompleted(Me, New DsGetAllHorarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for DsGetAllTurma.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DsGetAllTurma", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DsGetAllTurma() As System.Data.DataSet
            ' Blocking call that returns a DataSet.
            Dim results() As Object = Me.Invoke("DsGetAllTurma", New Object(-1) {})
            ' Casts the single result.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards Nothing as state.
        ''' </summary>
        Public Overloads Sub DsGetAllTurmaAsync()
            Me.DsGetAllTurmaAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous DsGetAllTurma.
        ''' </summary>
        Public Overloads Sub DsGetAllTurmaAsync(ByVal userState As Object)
            ' Caches the callback delegate.
            If (Me.DsGetAllTurmaOperationCompleted Is Nothing) Then
                Me.DsGetAllTurmaOperationCompleted = AddressOf Me.OnDsGetAllTurmaOperationCompleted
            End If
            ' Sends the empty-argument request in the background.
            Me.InvokeAsync("DsGetAllTurma", New Object(-1) {}, Me.DsGetAllTurmaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the finished DsGetAllTurma call.
        ''' </summary>
        Private Sub OnDsGetAllTurmaOperationCompleted(ByVal arg As Object)
            ' Checks for handlers.
            If (Not (Me.DsGetAllTurmaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises DsGetAllTurmaCompleted.
                RaiseEvent DsGetAllTurmaCompleted(Me, New DsGetAllTurmaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for DsGetAllUtilizador.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DsGetAllUtilizador", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DsGetAllUtilizador() As System.Data.DataSet
            ' Synchronous DataSet call.
            Dim results() As Object = Me.Invoke("DsGetAllUtilizador", New Object(-1) {})
            ' Casts to DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' No-state overload.
        ''' </summary>
        Public Overloads Sub DsGetAllUtilizadorAsync()
            Me.DsGetAllUtilizadorAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Background DsGetAllUtilizador.
        ''' </summary>
        Public Overloads Sub DsGetAllUtilizadorAsync(ByVal userState As Object)
            ' Stores the callback once.
            If (Me.DsGetAllUtilizadorOperationCompleted Is Nothing) Then
                Me.DsGetAllUtilizadorOperationCompleted = AddressOf Me.OnDsGetAllUtilizadorOperationCompleted
            End If
            ' Starts the request.
            Me.InvokeAsync("DsGetAllUtilizador", New Object(-1) {}, Me.DsGetAllUtilizadorOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion forwarding for DsGetAllUtilizador.
        ''' </summary>
        Private Sub OnDsGetAllUtilizadorOperationCompleted(ByVal arg As Object)
            ' Skips the event when unhandled.
            If (Not (Me.DsGetAllUtilizadorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raises DsGetAllUtilizadorCompleted.
                RaiseEvent DsGetAllUtilizadorCompleted(Me, New DsGetAllUtilizadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for DsGetListaEscaloes, which also returns a DataSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DsGetListaEscaloes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DsGetListaEscaloes() As System.Data.DataSet
            ' Blocking request with no parameters.
            Dim results() As Object = Me.Invoke("DsGetListaEscaloes", New Object(-1) {})
            ' Casts the single returned value to DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Forwards Nothing as the user state.
        ''' </summary>
        Public Overloads Sub DsGetListaEscaloesAsync()
            Me.DsGetListaEscaloesAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts DsGetListaEscaloes without blocking.
        ''' </summary>
        Public Overloads Sub DsGetListaEscaloesAsync(ByVal userState As Object)
            ' Callback delegate kept in the member after the first call.
            If (Me.DsGetListaEscaloesOperationCompleted Is Nothing) Then
                Me.DsGetListaEscaloesOperationCompleted = AddressOf Me.OnDsGetListaEscaloesOperationCompleted
            End If
            ' Queues the request with the cached callback and the caller's state, returning at
            ' once.
            Me.InvokeAsync("DsGetListaEscaloes", New Object(-1) {}, Me.DsGetListaEscaloesOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
