' Wraps calls to a remote SOAP web service as methods of a client proxy, so each remote operation
' looks like a local call. Each operation gets up to three members: a blocking function that calls
' Invoke and casts the first returned element to the declared type; a short async overload that
' forwards with a Nothing state; and a full async overload that sends the request through
' InvokeAsync. The reply of an async call arrives in a private handler that wraps it in a typed
' event-args object and raises the matching Completed event. Each operation keeps its own cached
' completion delegate, created on first use and reused afterwards. Callers should attach handlers
' before starting an async call, because a reply that arrives with no handler attached is dropped.
Namespace Sige3ws
    
    Partial Public Class SIGE3WebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Overloads Sub UtilizadorRemoverTurmaAsync(ByVal UtilizadorID As Long, ByVal TurmaID As Long)
            ' Passing Nothing as the state means this call has no key for CancelAsync to target
            ' later. It also means several such calls can be pending at the same time without
            ' clashing.
            Me.UtilizadorRemoverTurmaAsync(UtilizadorID, TurmaID, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UtilizadorRemoverTurmaAsync(ByVal UtilizadorID As Long, ByVal TurmaID As Long, ByVal userState As Object)
            ' The callback delegate is built only on the first async call and kept in the field,
            ' so later calls for this operation reuse the same SendOrPostCallback instead of
            ' allocating a new one each time.
            If (Me.UtilizadorRemoverTurmaOperationCompleted Is Nothing) Then
                Me.UtilizadorRemoverTurmaOperationCompleted = AddressOf Me.OnUtilizadorRemoverTurmaOperationCompleted
            End If
            ' The operation name and the argument order must match the SOAP method exactly,
            ' because the proxy maps array positions to message parts. Here UtilizadorID goes
            ' first and TurmaID second. InvokeAsync returns at once, and the callback runs later
            ' through the AsyncOperation created for userState. A non-Nothing userState that is
            ' still in use by another pending call is rejected with an exception.
            Me.InvokeAsync("UtilizadorRemoverTurma", New Object() {UtilizadorID, TurmaID}, Me.UtilizadorRemoverTurmaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the object that InvokeAsync passes to its callback when the request finishes,
        ''' fails or is cancelled, and turns it into the typed Completed event.
        ''' </summary>
        Private Sub OnUtilizadorRemoverTurmaOperationCompleted(ByVal arg As Object)
            ' UtilizadorRemoverTurmaCompletedEvent is the hidden delegate field that Visual Basic
            ' creates for the event, and it is Nothing while no handler is attached. In that case
            ' no event args are built and the outcome, including any error, is discarded.
            If (Not (Me.UtilizadorRemoverTurmaCompletedEvent) Is Nothing) Then
                ' The cast holds because InvokeAsync always hands its callback an
                ' InvokeCompletedEventArgs; any other argument type would throw
                ' InvalidCastException here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied across unchanged, so handlers
                ' must check Error and Cancelled before trusting anything built from Results. They
                ' can match UserState against the value they passed when starting the call.
                RaiseEvent UtilizadorRemoverTurmaCompleted(Me, New UtilizadorRemoverTurmaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetListaEscaloes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetListaEscaloes() As WSEscalao()
            ' Invoke blocks the calling thread until the response arrives or the Timeout property
            ' expires, which is 100000 ms, or 100 seconds, unless changed. A SOAP fault from the
            ' server surfaces as a SoapException, and transport failures surface as a
            ' WebException. The name string must equal this method's name, because Invoke looks up
            ' the SOAP metadata from the attribute on the method with that name.
            Dim results() As Object = Me.Invoke("GetListaEscaloes", New Object(-1) {})
            ' Element 0 of the results array is the deserialized return value. CType passes a
            ' Nothing element through unchanged, so callers may receive Nothing rather than an
            ' empty array.
            Return CType(results(0),WSEscalao())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetListaEscaloesAsync()
            ' Forwards with no state, so the completion can only be told apart from other
            ' GetListaEscaloes calls by the order in which they finish.
            Me.GetListaEscaloesAsync(CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetListaEscaloesAsync(ByVal userState As Object)
            ' The handler is attached lazily for the same reason as in the other async overloads:
            ' the first call for this operation creates the delegate and every later call reuses
            ' it.
            If (Me.GetListaEscaloesOperationCompleted Is Nothing) Then
                Me.GetListaEscaloesOperationCompleted = AddressOf Me.OnGetListaEscaloesOperationCompleted
            End If
            ' New Object(-1) {} declares an array with upper bound -1, which means zero elements,
            ' matching the remote operation that takes no parameters.
            Me.InvokeAsync("GetListaEscaloes", New Object(-1) {}, Me.GetListaEscaloesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetListaEscaloesOperationCompleted(ByVal arg As Object)
            ' With no subscriber the wrapped arguments are never built, so a failed
            ' GetListaEscaloes call started asynchronously goes unnoticed.
            If (Not (Me.GetListaEscaloesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GetListaEscaloesCompletedEventArgs receives the raw Results array. Any cast of
                ' Results(0) to the WSEscalao array happens inside that type, not here.
                RaiseEvent GetListaEscaloesCompleted(Me, New GetListaEscaloesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ApagarHorario", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ApagarHorario(ByVal ID As Long) As ResultOfBoolean
            ' The single Long is wrapped in a one-element array. A different ID type would
            ' serialize as a different XML type, and the server could then fail to bind the
            ' parameter.
            Dim results() As Object = Me.Invoke("ApagarHorario", New Object() {ID})
            ' The reply is cast to ResultOfBoolean rather than Boolean, so the caller gets the
            ' whole result object that the service returns.
            Return CType(results(0),ResultOfBoolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ApagarHorarioAsync(ByVal ID As Long)
            ' Same stateless forwarding as the other short overloads; the Long ID is passed
            ' through untouched.
            Me.ApagarHorarioAsync(ID, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ApagarHorarioAsync(ByVal ID As Long, ByVal userState As Object)
            If (Me.ApagarHorarioOperationCompleted Is Nothing) Then
                Me.ApagarHorarioOperationCompleted = AddressOf Me.OnApagarHorarioOperationCompleted
            End If
            ' The argument array must stay in step with the parameter list of the synchronous
            ' ApagarHorario declaration, since both paths send the same SOAP message shape.
            Me.InvokeAsync("ApagarHorario", New Object() {ID}, Me.ApagarHorarioOperationCompleted, userState)
        End Sub
        
        Private Sub OnApagarHorarioOperationCompleted(ByVal arg As Object)
            If (Not (Me.ApagarHorarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event is raised on whatever context the AsyncOperation posts to. When the
                ' call started on a UI thread, that context is the UI thread, so handlers can
                ' update controls directly.
                RaiseEvent ApagarHorarioCompleted(Me, New ApagarHorarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DesapagarHorario", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DesapagarHorario(ByVal ID As Long) As ResultOfBoolean
            ' DesapagarHorario uses the same single-ID message shape as ApagarHorario, so the
            ' request bodies differ only in the operation name and SOAPAction.
            Dim results() As Object = Me.Invoke("DesapagarHorario", New Object() {ID})
            Return CType(results(0),ResultOfBoolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DesapagarHorarioAsync(ByVal ID As Long)
            ' A Nothing state lets any number of DesapagarHorario requests run at the same time,
            ' but none of them can be cancelled individually.
            Me.DesapagarHorarioAsync(ID, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DesapagarHorarioAsync(ByVal ID As Long, ByVal userState As Object)
            If (Me.DesapagarHorarioOperationCompleted Is Nothing) Then
                Me.DesapagarHorarioOperationCompleted = AddressOf Me.OnDesapagarHorarioOperationCompleted
            End If
            ' The cached DesapagarHorarioOperationCompleted delegate is shared by every async
            ' DesapagarHorario call on this proxy instance, whatever userState each one carries.
            Me.InvokeAsync("DesapagarHorario", New Object() {ID}, Me.DesapagarHorarioOperationCompleted, userState)
        End Sub
        
        Private Sub OnDesapagarHorarioOperationCompleted(ByVal arg As Object)
            If (Not (Me.DesapagarHorarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The result values reach the handler only through
                ' DesapagarHorarioCompletedEventArgs, and only when at least one handler is
                ' attached.
                RaiseEvent DesapagarHorarioCompleted(Me, New DesapagarHorarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMovimentos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMovimentos(ByVal UtilizadorID As Long, ByVal tipoConta As ContaTipos, ByVal DataInicio As Date, ByVal DataFim As Date) As WSMovimento()
            ' The order UtilizadorID, tipoConta, DataInicio, DataFim must be kept. Swapping the
            ' two dates would still compile but would send them in each other's elements.
            ' XmlSerializer writes the ContaTipos value as its enum member name, and it writes
            ' each Date as xs:dateTime, whose offset depends on the Kind of the Date. For example,
            ' a Local date gets the machine's offset, such as +01:00, while an Unspecified date
            ' gets none.
            Dim results() As Object = Me.Invoke("GetMovimentos", New Object() {UtilizadorID, tipoConta, DataInicio, DataFim})
            ' The movements come back as a WSMovimento array cast from element 0. A reply without
            ' that element yields Nothing.
            Return CType(results(0),WSMovimento())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetMovimentosAsync(ByVal UtilizadorID As Long, ByVal tipoConta As ContaTipos, ByVal DataInicio As Date, ByVal DataFim As Date)
            ' Forwards all four query arguments unchanged and adds only the Nothing state.
            Me.GetMovimentosAsync(UtilizadorID, tipoConta, DataInicio, DataFim, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetMovimentosAsync(ByVal UtilizadorID As Long, ByVal tipoConta As ContaTipos, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal userState As Object)
            If (Me.GetMovimentosOperationCompleted Is Nothing) Then
                Me.GetMovimentosOperationCompleted = AddressOf Me.OnGetMovimentosOperationCompleted
            End If
            ' The async request carries the same four values in the same order as the blocking
            ' GetMovimentos, so the server cannot tell which path sent it.
            Me.InvokeAsync("GetMovimentos", New Object() {UtilizadorID, tipoConta, DataInicio, DataFim}, Me.GetMovimentosOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetMovimentosOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMovimentosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GetMovimentosCompletedEventArgs receives Results even when Error is set, and in
                ' that case Results is not a usable reply.
                RaiseEvent GetMovimentosCompleted(Me, New GetMovimentosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetRefeicoes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRefeicoes(ByVal UtilizadorID As Long, ByVal DataInicio As Date, ByVal DataFim As Date) As WSRefeicao()
            ' The three values are sent positionally: UtilizadorID, then DataInicio, then DataFim.
            ' Date Kind affects the serialized offset just as it does for GetMovimentos.
            Dim results() As Object = Me.Invoke("GetRefeicoes", New Object() {UtilizadorID, DataInicio, DataFim})
            ' The reply shares the WSRefeicao array type with GetRefeicoes2, so the same caller
            ' code can consume both results.
            Return CType(results(0),WSRefeicao())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetRefeicoesAsync(ByVal UtilizadorID As Long, ByVal DataInicio As Date, ByVal DataFim As Date)
            ' Stateless forwarding; the three query values pass through as given.
            Me.GetRefeicoesAsync(UtilizadorID, DataInicio, DataFim, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetRefeicoesAsync(ByVal UtilizadorID As Long, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal userState As Object)
            If (Me.GetRefeicoesOperationCompleted Is Nothing) Then
                Me.GetRefeicoesOperationCompleted = AddressOf Me.OnGetRefeicoesOperationCompleted
            End If
            ' Posts the same three-element message as the blocking call and returns immediately,
            ' without waiting for the reply.
            Me.InvokeAsync("GetRefeicoes", New Object() {UtilizadorID, DataInicio, DataFim}, Me.GetRefeicoesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetRefeicoesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetRefeicoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only when a handler exists; otherwise the meal list returned by the
                ' server is discarded.
                RaiseEvent GetRefeicoesCompleted(Me, New GetRefeicoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetRefeicoes2", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRefeicoes2(ByVal Data As Date) As WSRefeicao()
            ' Only one Date is sent, with no user identifier, so the server selects the records
            ' from the date alone.
            Dim results() As Object = Me.Invoke("GetRefeicoes2", New Object() {Data})
            Return CType(results(0),WSRefeicao())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetRefeicoes2Async(ByVal Data As Date)
            ' A Nothing state again means the caller cannot cancel this particular request.
            Me.GetRefeicoes2Async(Data, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetRefeicoes2Async(ByVal Data As Date, ByVal userState As Object)
            If (Me.GetRefeicoes2OperationCompleted Is Nothing) Then
                Me.GetRefeicoes2OperationCompleted = AddressOf Me.OnGetRefeicoes2OperationCompleted
            End If
            ' Wraps the single Date in a one-element array for the SOAP message.
            Me.InvokeAsync("GetRefeicoes2", New Object() {Data}, Me.GetRefeicoes2OperationCompleted, userState)
        End Sub
        
        Private Sub OnGetRefeicoes2OperationCompleted(ByVal arg As Object)
            If (Not (Me.GetRefeicoes2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GetRefeicoes2CompletedEventArgs carries its own UserState copy, which lets
                ' handlers tell overlapping requests apart when distinct states were supplied.
                RaiseEvent GetRefeicoes2Completed(Me, New GetRefeicoes2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetSaldoSubsidio", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetSaldoSubsidio(ByVal UtilizadorID As Long, ByVal valor As Decimal) As ResultOfBoolean
            ' Decimal serializes as xs:decimal, so a value such as 12.50 travels as exact decimal
            ' text with no binary floating-point rounding.
            Dim results() As Object = Me.Invoke("SetSaldoSubsidio", New Object() {UtilizadorID, valor})
            Return CType(results(0),ResultOfBoolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SetSaldoSubsidioAsync(ByVal UtilizadorID As Long, ByVal valor As Decimal)
            ' Stateless forwarding of UtilizadorID and valor.
            Me.SetSaldoSubsidioAsync(UtilizadorID, valor, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SetSaldoSubsidioAsync(ByVal UtilizadorID As Long, ByVal valor As Decimal, ByVal userState As Object)
            If (Me.SetSaldoSubsidioOperationCompleted Is Nothing) Then
                Me.SetSaldoSubsidioOperationCompleted = AddressOf Me.OnSetSaldoSubsidioOperationCompleted
            End If
            ' UtilizadorID must precede valor in the array; both are numeric, so an exchange of
            ' their positions would still be accepted by the compiler.
            Me.InvokeAsync("SetSaldoSubsidio", New Object() {UtilizadorID, valor}, Me.SetSaldoSubsidioOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetSaldoSubsidioOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetSaldoSubsidioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The handler sees the ResultOfBoolean reply only through
                ' SetSaldoSubsidioCompletedEventArgs, and only if the handler is attached before
                ' the reply arrives.
                RaiseEvent SetSaldoSubsidioCompleted(Me, New SetSaldoSubsidioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornarSaldoSubsidio", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornarSaldoSubsidio(ByVal UtilizadorID As Long) As ResultOfBoolean
            ' Sends only the user identifier and returns the ResultOfBoolean reply.
            Dim results() As Object = Me.Invoke("RetornarSaldoSubsidio", New Object() {UtilizadorID})
            Return CType(results(0),ResultOfBoolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetornarSaldoSubsidioAsync(ByVal UtilizadorID As Long)
            ' No state is attached, so overlapping calls cannot be distinguished in their
            ' completion events.
            Me.RetornarSaldoSubsidioAsync(UtilizadorID, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetornarSaldoSubsidioAsync(ByVal UtilizadorID As Long, ByVal userState As Object)
            If (Me.RetornarSaldoSubsidioOperationCompleted Is Nothing) Then
                Me.RetornarSaldoSubsidioOperationCompleted = AddressOf Me.OnRetornarSaldoSubsidioOperationCompleted
            End If
            ' Uses its own cached RetornarSaldoSubsidioOperationCompleted delegate, separate from
            ' the one for SetSaldoSubsidio.
            Me.InvokeAsync("RetornarSaldoSubsidio", New Object() {UtilizadorID}, Me.RetornarSaldoSubsidioOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornarSaldoSubsidioOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornarSaldoSubsidioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornarSaldoSubsidioCompleted(Me, New RetornarSaldoSubsidioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetSaldoManuais", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetSaldoManuais(ByVal UtilizadorID As Long, ByVal valor As Decimal) As ResultOfBoolean
            ' Same two-parameter shape as SetSaldoSubsidio (a Long and a Decimal); only the
            ' operation name decides which remote method runs.
            Dim results() As Object = Me.Invoke("SetSaldoManuais", New Object() {UtilizadorID, valor})
            Return CType(results(0),ResultOfBoolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SetSaldoManuaisAsync(ByVal UtilizadorID As Long, ByVal valor As Decimal)
            ' Stateless forwarding of both values.
            Me.SetSaldoManuaisAsync(UtilizadorID, valor, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SetSaldoManuaisAsync(ByVal UtilizadorID As Long, ByVal valor As Decimal, ByVal userState As Object)
            If (Me.SetSaldoManuaisOperationCompleted Is Nothing) Then
                Me.SetSaldoManuaisOperationCompleted = AddressOf Me.OnSetSaldoManuaisOperationCompleted
            End If
            ' Argument order is UtilizadorID, then valor, the same as in the blocking
            ' SetSaldoManuais.
            Me.InvokeAsync("SetSaldoManuais", New Object() {UtilizadorID, valor}, Me.SetSaldoManuaisOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetSaldoManuaisOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetSaldoManuaisCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetSaldoManuaisCompleted(Me, New SetSaldoManuaisCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RetornarSaldoManuais", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RetornarSaldoManuais(ByVal UtilizadorID As Long) As ResultOfBoolean
            ' The blocking call holds the calling thread until the reply arrives or Timeout
            ' expires.
            Dim results() As Object = Me.Invoke("RetornarSaldoManuais", New Object() {UtilizadorID})
            Return CType(results(0),ResultOfBoolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RetornarSaldoManuaisAsync(ByVal UtilizadorID As Long)
            ' Forwards with a Nothing state.
            Me.RetornarSaldoManuaisAsync(UtilizadorID, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RetornarSaldoManuaisAsync(ByVal UtilizadorID As Long, ByVal userState As Object)
            If (Me.RetornarSaldoManuaisOperationCompleted Is Nothing) Then
                Me.RetornarSaldoManuaisOperationCompleted = AddressOf Me.OnRetornarSaldoManuaisOperationCompleted
            End If
            ' Returns immediately; the outcome arrives later through
            ' RetornarSaldoManuaisCompleted.
            Me.InvokeAsync("RetornarSaldoManuais", New Object() {UtilizadorID}, Me.RetornarSaldoManuaisOperationCompleted, userState)
        End Sub
        
        Private Sub OnRetornarSaldoManuaisOperationCompleted(ByVal arg As Object)
            If (Not (Me.RetornarSaldoManuaisCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RetornarSaldoManuaisCompleted(Me, New RetornarSaldoManuaisCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/QuemEstaNaEscola", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QuemEstaNaEscola(ByVal TurmaID As Long) As Long()
            ' Takes a TurmaID rather than a user identifier, and the reply is a plain array of
            ' Long values instead of a ResultOfBoolean.
            Dim results() As Object = Me.Invoke("QuemEstaNaEscola", New Object() {TurmaID})
            ' CType converts element 0 to a Long array. A Nothing element gives Nothing, which
            ' callers should check before reading Length.
            Return CType(results(0),Long())
        End Function
        
        '''<remarks/>
        Public Overloads Sub QuemEstaNaEscolaAsync(ByVal TurmaID As Long)
            ' Stateless forwarding of the single TurmaID.
            Me.QuemEstaNaEscolaAsync(TurmaID, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub QuemEstaNaEscolaAsync(ByVal TurmaID As Long, ByVal userState As Object)
            If (Me.QuemEstaNaEscolaOperationCompleted Is Nothing) Then
                Me.QuemEstaNaEscolaOperationCompleted = AddressOf Me.OnQuemEstaNaEscolaOperationCompleted
            End If
            ' Sends the TurmaID in a one-element array, matching the parameter list of the
            ' blocking call.
            Me.InvokeAsync("QuemEstaNaEscola", New Object() {TurmaID}, Me.QuemEstaNaEscolaOperationCompleted, userState)
        End Sub
        
        Private Sub OnQuemEstaNaEscolaOperationCompleted(ByVal arg As Object)
            If (Not (Me.QuemEstaNaEscolaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Long array reaches handlers only through QuemEstaNaEscolaCompletedEventArgs.
                RaiseEvent QuemEstaNaEscolaCompleted(Me, New QuemEstaNaEscolaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Multa", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Multa(ByVal UtilizadorID As Long, ByVal Valor As Decimal, ByVal descricao As String) As ResultOfBoolean
            ' The three values go in the order UtilizadorID, Valor, descricao. The string is
            ' serialized as XML text, so special characters are escaped by the serializer and need
            ' no manual encoding.
            Dim results() As Object = Me.Invoke("Multa", New Object() {UtilizadorID, Valor, descricao})
            Return CType(results(0),ResultOfBoolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub MultaAsync(ByVal UtilizadorID As Long, ByVal Valor As Decimal, ByVal descricao As String)
            ' Stateless forwarding of all three values.
            Me.MultaAsync(UtilizadorID, Valor, descricao, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MultaAsync(ByVal UtilizadorID As Long, ByVal Valor As Decimal, ByVal descricao As String, ByVal userState As Object)
            If (Me.MultaOperationCompleted Is Nothing) Then
                Me.MultaOperationCompleted = AddressOf Me.OnMultaOperationCompleted
            End If
            ' Sends the same three-element message as the blocking Multa.
            Me.InvokeAsync("Multa", New Object() {UtilizadorID, Valor, descricao}, Me.MultaOperationCompleted, userState)
        End Sub
        
        Private Sub OnMultaOperationCompleted(ByVal arg As Object)
            If (Not (Me.MultaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only when a handler is attached; otherwise the ResultOfBoolean reply is
                ' dropped.
                RaiseEvent MultaCompleted(Me, New MultaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Venda", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Venda(ByVal Processo As Integer, ByVal Valor As Decimal, ByVal descricao As String) As ResultOfBoolean
            ' The first parameter is an Integer rather than a Long, so it serializes as xs:int,
            ' and values above 2,147,483,647 cannot be sent. The order is Processo, Valor,
            ' descricao.
            Dim results() As Object = Me.Invoke("Venda", New Object() {Processo, Valor, descricao})
            Return CType(results(0),ResultOfBoolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub VendaAsync(ByVal Processo As Integer, ByVal Valor As Decimal, ByVal descricao As String)
            ' Stateless forwarding; the Integer Processo keeps its type.
            Me.VendaAsync(Processo, Valor, descricao, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub VendaAsync(ByVal Processo As Integer, ByVal Valor As Decimal, ByVal descricao As String, ByVal userState As Object)
            If (Me.VendaOperationCompleted Is Nothing) Then
                Me.VendaOperationCompleted = AddressOf Me.OnVendaOperationCompleted
            End If
            ' The async request carries the Integer Processo, not a Long, matching the blocking
            ' Venda.
            Me.InvokeAsync("Venda", New Object() {Processo, Valor, descricao}, Me.VendaOperationCompleted, userState)
        End Sub
        
        Private Sub OnVendaOperationCompleted(ByVal arg As Object)
            If (Not (Me.VendaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' VendaCompletedEventArgs receives the raw results and the error state unchanged.
                RaiseEvent VendaCompleted(Me, New VendaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddGroupToUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddGroupToUser(ByVal UtilizadorID As Long, ByVal GrupoID As Long) As ResultOfBoolean
            ' The order is UtilizadorID, then GrupoID. Both are Long, so swapping them would
            ' compile but would send each value in the other's element.
            Dim results() As Object = Me.Invoke("AddGroupToUser", New Object() {UtilizadorID, GrupoID})
            Return CType(results(0),ResultOfBoolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddGroupToUserAsync(ByVal UtilizadorID As Long, ByVal GrupoID As Long)
            ' Stateless forwarding of both identifiers.
            Me.AddGroupToUserAsync(UtilizadorID, GrupoID, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddGroupToUserAsync(ByVal UtilizadorID As Long, ByVal GrupoID As Long, ByVal userState As Object)
            If (Me.AddGroupToUserOperationCompleted Is Nothing) Then
                Me.AddGroupToUserOperationCompleted = AddressOf Me.OnAddGroupToUserOperationCompleted
            End If
            ' Same two-Long message as the blocking AddGroupToUser, posted without waiting for the
            ' reply.
            Me.InvokeAsync("AddGroupToUser", New Object() {UtilizadorID, GrupoID}, Me.AddGroupToUserOperationCompleted, userState)
        End Sub
        
        Private Sub OnAddGroupToUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddGroupToUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' AddGroupToUserCompletedEventArgs carries UserState so that concurrent requests
                ' given distinct states can be told apart.
                RaiseEvent AddGroupToUserCompleted(Me, New AddGroupToUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RemoveGroupFromUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RemoveGroupFromUser(ByVal UtilizadorID As Long, ByVal GrupoID As Long) As ResultOfBoolean
            ' Sends the same two-Long shape as AddGroupToUser, so only the operation name
            ' determines whether the server adds or removes the group. The call blocks until the
            ' reply arrives.
            Dim results() As Object = Me.Invoke("RemoveGroupFromUser", New Object() {UtilizadorID, GrupoID})
            ' The ResultOfBoolean is cast from element 0 and returned as is, so a Nothing reply
            ' element reaches the caller as Nothing.
            Return CType(results(0),ResultOfBoolean)
        End Function
        
    End Class
    
End Namespace
