' Lets callers run each operation of one remote SOAP service either as a blocking call or as an
' event-based call. Each blocking function passes its operation name and a positional argument
' array to the inherited Invoke, which sends a document/literal wrapped request, waits for the
' reply and returns the response values; the function casts the first of these. Each Async
' overload binds a per-operation completion delegate the first time it is used, then passes the
' same name and arguments to InvokeAsync. When the call finishes, the private handler wraps the
' base completion data in an operation-specific args object and raises the matching Completed
' event. Each name string must match a method of this class that carries the SOAP attribute,
' because Invoke and InvokeAsync read the message mapping from that method.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sige3ws
    
    Partial Public Class SIGE3WebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Overloads Sub RemoveGroupFromUserAsync(ByVal UtilizadorID As Long, ByVal GrupoID As Long)
            ' Passing Nothing as userState means the raised completion args carry no caller token,
            ' so a caller who starts this operation several times at once cannot tell the replies
            ' apart by UserState.
            Me.RemoveGroupFromUserAsync(UtilizadorID, GrupoID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RemoveGroupFromUserAsync(ByVal UtilizadorID As Long, ByVal GrupoID As Long, ByVal userState As Object)
            ' The delegate field is Nothing until the first asynchronous call on this instance.
            ' After that it is reused, so the handler is bound once and not rebuilt on every call.
            If (Me.RemoveGroupFromUserOperationCompleted Is Nothing) Then
                ' AddressOf binds the handler to this proxy instance, so the Completed event is
                ' raised on the same object the caller subscribed to.
                Me.RemoveGroupFromUserOperationCompleted = AddressOf Me.OnRemoveGroupFromUserOperationCompleted
            End If
            ' InvokeAsync returns at once. The two Long values are sent as request parameters in
            ' this order, and userState comes back unchanged in the completion args. The base
            ' class posts the callback through the synchronization context that is current at this
            ' call, so in a UI application the Completed event fires on the calling thread.
            Me.InvokeAsync("RemoveGroupFromUser", New Object() {UtilizadorID, GrupoID}, Me.RemoveGroupFromUserOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The parameter is typed Object because the callback is a SendOrPostCallback. It runs once
        ''' per finished call, whether that call succeeded, failed or was cancelled.
        ''' </summary>
        Private Sub OnRemoveGroupFromUserOperationCompleted(ByVal arg As Object)
            ' RemoveGroupFromUserCompletedEvent is the hidden delegate field that Visual Basic
            ' creates for the event. When no handler is attached, the outcome is dropped without
            ' notice, including any Error.
            If (Not (Me.RemoveGroupFromUserCompletedEvent) Is Nothing) Then
                ' The base class hands InvokeCompletedEventArgs to this callback, which is what
                ' lets the CType succeed. Any other object here would make the cast throw
                ' InvalidCastException.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are forwarded in this order. A remote
                ' fault or transport failure arrives in Error instead of being thrown, so handlers
                ' must check Error and Cancelled before they rely on any result.
                RaiseEvent RemoveGroupFromUserCompleted(Me, New RemoveGroupFromUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllAnoWithExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllAnoWithExternalID() As WSAno()
            ' New Object(-1) {} is an empty array: an upper bound of -1 gives zero elements, so
            ' the request carries no parameters. Invoke blocks until the reply arrives, and it
            ' throws on a SOAP fault or transport failure instead of returning.
            Dim results() As Object = Me.Invoke("GetAllAnoWithExternalID", New Object(-1) {})
            ' Element 0 of the returned values holds the operation's return value. CType passes
            ' Nothing through unchanged, so a reply without the array yields Nothing, and callers
            ' must handle that separately from an empty array.
            Return CType(results(0),WSAno())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllAnoWithExternalIDAsync()
            ' Delegates with Nothing as the state token. The completion handler still runs, and
            ' UserState in the raised args is Nothing.
            Me.GetAllAnoWithExternalIDAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllAnoWithExternalIDAsync(ByVal userState As Object)
            ' Each operation keeps its own delegate field. Because of that, the completion of one
            ' operation can only raise that operation's own event.
            If (Me.GetAllAnoWithExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllAnoWithExternalIDOperationCompleted = AddressOf Me.OnGetAllAnoWithExternalIDOperationCompleted
            End If
            ' An argument array is required even when there are no parameters, because InvokeAsync
            ' takes the parameter list positionally.
            Me.InvokeAsync("GetAllAnoWithExternalID", New Object(-1) {}, Me.GetAllAnoWithExternalIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllAnoWithExternalIDOperationCompleted(ByVal arg As Object)
            ' Raising the event is skipped when the hidden event field is Nothing, so an
            ' unsubscribed caller gets no signal that the call finished.
            If (Not (Me.GetAllAnoWithExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The args object receives the raw Results array and not the cast WSAno array that
                ' the blocking function returns.
                RaiseEvent GetAllAnoWithExternalIDCompleted(Me, New GetAllAnoWithExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllAnoWithoutExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllAnoWithoutExternalID() As WSAno()
            ' Only the operation name separates this call from its with-external-ID counterpart. A
            ' string that does not match this method's name breaks the lookup of its SOAP mapping.
            Dim results() As Object = Me.Invoke("GetAllAnoWithoutExternalID", New Object(-1) {})
            ' Same rule as the other list queries: a missing array comes back as Nothing, not as
            ' an empty WSAno array.
            Return CType(results(0),WSAno())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllAnoWithoutExternalIDAsync()
            ' Shorthand for the state-taking overload with Nothing as the token.
            Me.GetAllAnoWithoutExternalIDAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllAnoWithoutExternalIDAsync(ByVal userState As Object)
            ' This field is written without locking. Two threads making their first call at the
            ' same moment may each assign it, but both assign the same bound handler, so either
            ' value works.
            If (Me.GetAllAnoWithoutExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllAnoWithoutExternalIDOperationCompleted = AddressOf Me.OnGetAllAnoWithoutExternalIDOperationCompleted
            End If
            ' The reply is matched to this call through the state the base class records for it,
            ' not through the operation name.
            Me.InvokeAsync("GetAllAnoWithoutExternalID", New Object(-1) {}, Me.GetAllAnoWithoutExternalIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllAnoWithoutExternalIDOperationCompleted(ByVal arg As Object)
            ' A handler attached after the call started still receives the event, because the
            ' check happens at completion time and not when the call is issued.
            If (Not (Me.GetAllAnoWithoutExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled is True when the call was stopped through the base class's CancelAsync
                ' with the same userState. Error and Cancelled then describe the outcome, and
                ' there is no usable result.
                RaiseEvent GetAllAnoWithoutExternalIDCompleted(Me, New GetAllAnoWithoutExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllCicloWithExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllCicloWithExternalID() As WSCiclo()
            ' Invoke runs on the calling thread and holds it for the whole round trip, so calling
            ' this from a UI thread freezes the interface until the reply or a timeout.
            Dim results() As Object = Me.Invoke("GetAllCicloWithExternalID", New Object(-1) {})
            ' The cast to WSCiclo() throws InvalidCastException if the deserialized value has
            ' another type. It cannot fail on Nothing.
            Return CType(results(0),WSCiclo())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllCicloWithExternalIDAsync()
            ' Lets the operation be started without a state object. Repeated overlapping calls
            ' made this way all report Nothing as UserState.
            Me.GetAllCicloWithExternalIDAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllCicloWithExternalIDAsync(ByVal userState As Object)
            ' Same one-time binding of the completion delegate used by every Async overload in
            ' this class.
            If (Me.GetAllCicloWithExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllCicloWithExternalIDOperationCompleted = AddressOf Me.OnGetAllCicloWithExternalIDOperationCompleted
            End If
            ' Each call made through this line gets its own completion. The shared delegate field
            ' only chooses which handler runs, not which call it belongs to.
            Me.InvokeAsync("GetAllCicloWithExternalID", New Object(-1) {}, Me.GetAllCicloWithExternalIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllCicloWithExternalIDOperationCompleted(ByVal arg As Object)
            ' The event field is read once for the check and again by RaiseEvent. A handler
            ' removed between the two reads is skipped safely, because RaiseEvent checks the field
            ' again.
            If (Not (Me.GetAllCicloWithExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is still the untyped Object array here; reading the WSCiclo values is
                ' left to the args object.
                RaiseEvent GetAllCicloWithExternalIDCompleted(Me, New GetAllCicloWithExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllCicloWithoutExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllCicloWithoutExternalID() As WSCiclo()
            ' The reply for this operation is decoded into the same WSCiclo type as the
            ' with-external-ID query, so both can be processed by shared code.
            Dim results() As Object = Me.Invoke("GetAllCicloWithoutExternalID", New Object(-1) {})
            ' Element 0 is the only response value read; the wrapped response style puts the
            ' return value first.
            Return CType(results(0),WSCiclo())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllCicloWithoutExternalIDAsync()
            ' Same delegation pattern as the other parameterless Async shorthands.
            Me.GetAllCicloWithoutExternalIDAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllCicloWithoutExternalIDAsync(ByVal userState As Object)
            ' The field is an instance member, so each proxy object binds its own handler;
            ' separate proxies do not share completion delegates.
            If (Me.GetAllCicloWithoutExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllCicloWithoutExternalIDOperationCompleted = AddressOf Me.OnGetAllCicloWithoutExternalIDOperationCompleted
            End If
            ' The operation name here must stay identical to the blocking function's name above,
            ' or the asynchronous path loses its SOAP mapping.
            Me.InvokeAsync("GetAllCicloWithoutExternalID", New Object(-1) {}, Me.GetAllCicloWithoutExternalIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllCicloWithoutExternalIDOperationCompleted(ByVal arg As Object)
            ' When no one has subscribed, the completion is consumed here, and a failed call
            ' leaves no trace.
            If (Not (Me.GetAllCicloWithoutExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState is whatever object was passed to the Async overload, returned as the
                ' same reference and not a copy.
                RaiseEvent GetAllCicloWithoutExternalIDCompleted(Me, New GetAllCicloWithoutExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllDisciplinaWithExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllDisciplinaWithExternalID() As WSDisciplina()
            ' No parameters are sent, so the service alone decides which WSDisciplina entries are
            ' returned.
            Dim results() As Object = Me.Invoke("GetAllDisciplinaWithExternalID", New Object(-1) {})
            ' CType performs a reference cast of the deserialized array; no elements are copied or
            ' converted.
            Return CType(results(0),WSDisciplina())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllDisciplinaWithExternalIDAsync()
            ' Delegates with a Nothing state. Cancelling such a call through the base class would
            ' need Nothing as the token too.
            Me.GetAllDisciplinaWithExternalIDAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllDisciplinaWithExternalIDAsync(ByVal userState As Object)
            ' This check keeps the delegate from being rebuilt on every call.
            If (Me.GetAllDisciplinaWithExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllDisciplinaWithExternalIDOperationCompleted = AddressOf Me.OnGetAllDisciplinaWithExternalIDOperationCompleted
            End If
            ' The callback is posted back when the call completes, fails or is cancelled, and only
            ' then does the handler below run.
            Me.InvokeAsync("GetAllDisciplinaWithExternalID", New Object(-1) {}, Me.GetAllDisciplinaWithExternalIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllDisciplinaWithExternalIDOperationCompleted(ByVal arg As Object)
            ' Mirrors the other completion handlers: the event fires only when at least one
            ' handler is attached.
            If (Not (Me.GetAllDisciplinaWithExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A handler must read Error before any result: when Error is set, no valid
                ' response values came back.
                RaiseEvent GetAllDisciplinaWithExternalIDCompleted(Me, New GetAllDisciplinaWithExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllDisciplinaWithoutExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllDisciplinaWithoutExternalID() As WSDisciplina()
            ' The blocking call raises the same exceptions as the other queries, so callers need
            ' the same error handling for both list variants.
            Dim results() As Object = Me.Invoke("GetAllDisciplinaWithoutExternalID", New Object(-1) {})
            ' An empty reply list reaches the caller either as an empty array or as Nothing,
            ' depending on what the response holds, so both cases need handling.
            Return CType(results(0),WSDisciplina())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllDisciplinaWithoutExternalIDAsync()
            ' Shorthand for the overload below with no caller state.
            Me.GetAllDisciplinaWithoutExternalIDAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllDisciplinaWithoutExternalIDAsync(ByVal userState As Object)
            ' The delegate is bound the first time and reused afterwards.
            If (Me.GetAllDisciplinaWithoutExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllDisciplinaWithoutExternalIDOperationCompleted = AddressOf Me.OnGetAllDisciplinaWithoutExternalIDOperationCompleted
            End If
            ' Same operation name as the blocking function, with an empty parameter list.
            Me.InvokeAsync("GetAllDisciplinaWithoutExternalID", New Object(-1) {}, Me.GetAllDisciplinaWithoutExternalIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllDisciplinaWithoutExternalIDOperationCompleted(ByVal arg As Object)
            ' Without a subscriber this completion is discarded.
            If (Not (Me.GetAllDisciplinaWithoutExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four InvokeCompletedEventArgs members are passed in the constructor order
                ' that the other completion args use.
                RaiseEvent GetAllDisciplinaWithoutExternalIDCompleted(Me, New GetAllDisciplinaWithoutExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PassarTodasParaSemTurma", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PassarTodasParaSemTurma() As Boolean
            ' Sends a request with no parameters and blocks until the Boolean reply arrives or
            ' Invoke throws.
            Dim results() As Object = Me.Invoke("PassarTodasParaSemTurma", New Object(-1) {})
            ' With Option Strict Off, CType of Nothing to Boolean gives False. A reply whose first
            ' value is missing therefore reads the same as an explicit False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PassarTodasParaSemTurmaAsync()
            ' Starts the operation without a state object, so its completion args report Nothing
            ' as UserState.
            Me.PassarTodasParaSemTurmaAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PassarTodasParaSemTurmaAsync(ByVal userState As Object)
            ' This operation's own delegate field is bound on first use.
            If (Me.PassarTodasParaSemTurmaOperationCompleted Is Nothing) Then
                Me.PassarTodasParaSemTurmaOperationCompleted = AddressOf Me.OnPassarTodasParaSemTurmaOperationCompleted
            End If
            ' The Boolean reply is not read here; it travels in the Results array to the
            ' completion handler.
            Me.InvokeAsync("PassarTodasParaSemTurma", New Object(-1) {}, Me.PassarTodasParaSemTurmaOperationCompleted, userState)
        End Sub
        
        Private Sub OnPassarTodasParaSemTurmaOperationCompleted(ByVal arg As Object)
            ' A caller that skips subscribing cannot learn the Boolean outcome, because the result
            ' only reaches a handler.
            If (Not (Me.PassarTodasParaSemTurmaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the Boolean as its first element. The args object receives the
                ' array unconverted.
                RaiseEvent PassarTodasParaSemTurmaCompleted(Me, New PassarTodasParaSemTurmaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvarUtilzador2", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SalvarUtilzador2(ByVal utilizador As WSUtilizador) As ResultOfInt64
            ' The WSUtilizador object is serialized as the single request parameter. A Nothing
            ' argument is passed to the serializer as it is.
            Dim results() As Object = Me.Invoke("SalvarUtilzador2", New Object() {utilizador})
            ' The reply is cast to ResultOfInt64; a Nothing reply value stays Nothing after the
            ' cast.
            Return CType(results(0),ResultOfInt64)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SalvarUtilzador2Async(ByVal utilizador As WSUtilizador)
            ' Forwards the same WSUtilizador reference with a Nothing state token.
            Me.SalvarUtilzador2Async(utilizador, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SalvarUtilzador2Async(ByVal utilizador As WSUtilizador, ByVal userState As Object)
            ' The delegate for this operation is bound once per proxy instance.
            If (Me.SalvarUtilzador2OperationCompleted Is Nothing) Then
                Me.SalvarUtilzador2OperationCompleted = AddressOf Me.OnSalvarUtilzador2OperationCompleted
            End If
            ' The argument array holds one element, the utilizador reference. It is serialized
            ' when the request is sent, not at this line.
            Me.InvokeAsync("SalvarUtilzador2", New Object() {utilizador}, Me.SalvarUtilzador2OperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvarUtilzador2OperationCompleted(ByVal arg As Object)
            ' Skips raising the event when nothing is subscribed, so the save outcome and any
            ' Error are lost.
            If (Not (Me.SalvarUtilzador2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive the raw Results array, whose first element is the ResultOfInt64
                ' value.
                RaiseEvent SalvarUtilzador2Completed(Me, New SalvarUtilzador2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllEscalaoWithExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllEscalaoWithExternalID() As WSEscalao()
            ' An empty parameter array is sent, and Invoke blocks for the reply.
            Dim results() As Object = Me.Invoke("GetAllEscalaoWithExternalID", New Object(-1) {})
            ' Element 0 is cast to WSEscalao(); Nothing passes through unchanged.
            Return CType(results(0),WSEscalao())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllEscalaoWithExternalIDAsync()
            ' Delegates to the state-taking overload with Nothing.
            Me.GetAllEscalaoWithExternalIDAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllEscalaoWithExternalIDAsync(ByVal userState As Object)
            ' The delegate is bound once and reused for every later asynchronous call.
            If (Me.GetAllEscalaoWithExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllEscalaoWithExternalIDOperationCompleted = AddressOf Me.OnGetAllEscalaoWithExternalIDOperationCompleted
            End If
            ' The name must match the blocking function above for the SOAP mapping to resolve.
            Me.InvokeAsync("GetAllEscalaoWithExternalID", New Object(-1) {}, Me.GetAllEscalaoWithExternalIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllEscalaoWithExternalIDOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the completion is dropped.
            If (Not (Me.GetAllEscalaoWithExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled reach the handler exactly as the base class reported them.
                RaiseEvent GetAllEscalaoWithExternalIDCompleted(Me, New GetAllEscalaoWithExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllEscalaoWithoutExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllEscalaoWithoutExternalID() As WSEscalao()
            ' This is the without-external-ID counterpart; it uses the same WSEscalao type and the
            ' same empty request.
            Dim results() As Object = Me.Invoke("GetAllEscalaoWithoutExternalID", New Object(-1) {})
            ' Callers must handle both Nothing and an empty array as "no entries".
            Return CType(results(0),WSEscalao())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllEscalaoWithoutExternalIDAsync()
            ' Shorthand with no caller state.
            Me.GetAllEscalaoWithoutExternalIDAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllEscalaoWithoutExternalIDAsync(ByVal userState As Object)
            ' Separate delegate field, so this completion never raises the with-external-ID event.
            If (Me.GetAllEscalaoWithoutExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllEscalaoWithoutExternalIDOperationCompleted = AddressOf Me.OnGetAllEscalaoWithoutExternalIDOperationCompleted
            End If
            ' Returns immediately; the outcome arrives only through the Completed event.
            Me.InvokeAsync("GetAllEscalaoWithoutExternalID", New Object(-1) {}, Me.GetAllEscalaoWithoutExternalIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllEscalaoWithoutExternalIDOperationCompleted(ByVal arg As Object)
            ' The completion is discarded when no handler is attached.
            If (Not (Me.GetAllEscalaoWithoutExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UserState lets a handler match this completion to the call that started it when
                ' several calls overlap.
                RaiseEvent GetAllEscalaoWithoutExternalIDCompleted(Me, New GetAllEscalaoWithoutExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllTurmaWithExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllTurmaWithExternalID() As WSTurma()
            ' A blocking round trip with no parameters.
            Dim results() As Object = Me.Invoke("GetAllTurmaWithExternalID", New Object(-1) {})
            ' The cast to WSTurma() throws only when the deserialized value is of another type.
            Return CType(results(0),WSTurma())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllTurmaWithExternalIDAsync()
            ' Starts the operation with a Nothing state.
            Me.GetAllTurmaWithExternalIDAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllTurmaWithExternalIDAsync(ByVal userState As Object)
            ' Lazy, per-instance binding, as in the other operations.
            If (Me.GetAllTurmaWithExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllTurmaWithExternalIDOperationCompleted = AddressOf Me.OnGetAllTurmaWithExternalIDOperationCompleted
            End If
            ' Passes an empty, positional argument list together with the stored delegate.
            Me.InvokeAsync("GetAllTurmaWithExternalID", New Object(-1) {}, Me.GetAllTurmaWithExternalIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllTurmaWithExternalIDOperationCompleted(ByVal arg As Object)
            ' The event fires only when a handler is attached.
            If (Not (Me.GetAllTurmaWithExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is passed on, with its first element holding the WSTurma
                ' array.
                RaiseEvent GetAllTurmaWithExternalIDCompleted(Me, New GetAllTurmaWithExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllTurmaWithoutExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllTurmaWithoutExternalID() As WSTurma()
            ' Differs from the with-external-ID query only in the operation name sent.
            Dim results() As Object = Me.Invoke("GetAllTurmaWithoutExternalID", New Object(-1) {})
            ' Nothing in the first element yields Nothing here, not an empty WSTurma array.
            Return CType(results(0),WSTurma())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllTurmaWithoutExternalIDAsync()
            ' Delegates with a Nothing state token.
            Me.GetAllTurmaWithoutExternalIDAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllTurmaWithoutExternalIDAsync(ByVal userState As Object)
            ' This operation's delegate field is bound once.
            If (Me.GetAllTurmaWithoutExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllTurmaWithoutExternalIDOperationCompleted = AddressOf Me.OnGetAllTurmaWithoutExternalIDOperationCompleted
            End If
            ' The callback runs on the synchronization context captured at this call.
            Me.InvokeAsync("GetAllTurmaWithoutExternalID", New Object(-1) {}, Me.GetAllTurmaWithoutExternalIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllTurmaWithoutExternalIDOperationCompleted(ByVal arg As Object)
            ' An unsubscribed proxy drops this completion.
            If (Not (Me.GetAllTurmaWithoutExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers should check Error before reading the WSTurma result.
                RaiseEvent GetAllTurmaWithoutExternalIDCompleted(Me, New GetAllTurmaWithoutExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllUtilizadorWithExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllUtilizadorWithExternalID() As WSUtilizador()
            ' The request carries no parameters; the reply is decoded into WSUtilizador objects,
            ' the same type sent by SalvarUtilzador2.
            Dim results() As Object = Me.Invoke("GetAllUtilizadorWithExternalID", New Object(-1) {})
            ' Nothing passes through the cast unchanged.
            Return CType(results(0),WSUtilizador())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllUtilizadorWithExternalIDAsync()
            ' Shorthand with no caller state.
            Me.GetAllUtilizadorWithExternalIDAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllUtilizadorWithExternalIDAsync(ByVal userState As Object)
            ' Bound once per proxy instance.
            If (Me.GetAllUtilizadorWithExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllUtilizadorWithExternalIDOperationCompleted = AddressOf Me.OnGetAllUtilizadorWithExternalIDOperationCompleted
            End If
            ' Shares its name with the blocking function so that both paths use the same SOAP
            ' mapping.
            Me.InvokeAsync("GetAllUtilizadorWithExternalID", New Object(-1) {}, Me.GetAllUtilizadorWithExternalIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllUtilizadorWithExternalIDOperationCompleted(ByVal arg As Object)
            ' The completion is dropped when nothing is subscribed.
            If (Not (Me.GetAllUtilizadorWithExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are forwarded unchanged.
                RaiseEvent GetAllUtilizadorWithExternalIDCompleted(Me, New GetAllUtilizadorWithExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllUtilizadorWithoutExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllUtilizadorWithoutExternalID() As WSUtilizador()
            ' The without-external-ID counterpart, returning the same WSUtilizador type.
            Dim results() As Object = Me.Invoke("GetAllUtilizadorWithoutExternalID", New Object(-1) {})
            ' The first response value is cast, and a missing value yields Nothing.
            Return CType(results(0),WSUtilizador())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllUtilizadorWithoutExternalIDAsync()
            ' Delegates with Nothing as the state token.
            Me.GetAllUtilizadorWithoutExternalIDAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllUtilizadorWithoutExternalIDAsync(ByVal userState As Object)
            ' This operation's own delegate field is bound once.
            If (Me.GetAllUtilizadorWithoutExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllUtilizadorWithoutExternalIDOperationCompleted = AddressOf Me.OnGetAllUtilizadorWithoutExternalIDOperationCompleted
            End If
            ' Returns at once; the reply arrives only through
            ' GetAllUtilizadorWithoutExternalIDCompleted.
            Me.InvokeAsync("GetAllUtilizadorWithoutExternalID", New Object(-1) {}, Me.GetAllUtilizadorWithoutExternalIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllUtilizadorWithoutExternalIDOperationCompleted(ByVal arg As Object)
            ' Without a handler the completion is discarded.
            If (Not (Me.GetAllUtilizadorWithoutExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array goes to the args object without being cast.
                RaiseEvent GetAllUtilizadorWithoutExternalIDCompleted(Me, New GetAllUtilizadorWithoutExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllUtilizadorGrupoWithExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllUtilizadorGrupoWithExternalID() As WSUtilizadorGrupo()
            ' This is the only list query here that returns WSUtilizadorGrupo values, and the
            ' request carries no parameters.
            Dim results() As Object = Me.Invoke("GetAllUtilizadorGrupoWithExternalID", New Object(-1) {})
            ' The cast to WSUtilizadorGrupo() passes Nothing through, so callers must check for
            ' it.
            Return CType(results(0),WSUtilizadorGrupo())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetAllUtilizadorGrupoWithExternalIDAsync()
            ' Starts the call with a Nothing state token.
            Me.GetAllUtilizadorGrupoWithExternalIDAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetAllUtilizadorGrupoWithExternalIDAsync(ByVal userState As Object)
            ' The delegate is bound on first use and kept on this instance.
            If (Me.GetAllUtilizadorGrupoWithExternalIDOperationCompleted Is Nothing) Then
                Me.GetAllUtilizadorGrupoWithExternalIDOperationCompleted = AddressOf Me.OnGetAllUtilizadorGrupoWithExternalIDOperationCompleted
            End If
            ' The name must match the blocking function above, which supplies the SOAP mapping.
            Me.InvokeAsync("GetAllUtilizadorGrupoWithExternalID", New Object(-1) {}, Me.GetAllUtilizadorGrupoWithExternalIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllUtilizadorGrupoWithExternalIDOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the completion and any Error are dropped.
            If (Not (Me.GetAllUtilizadorGrupoWithExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive Results, Error, Cancelled and UserState exactly as the base
                ' class reported them.
                RaiseEvent GetAllUtilizadorGrupoWithExternalIDCompleted(Me, New GetAllUtilizadorGrupoWithExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
