' Client stubs for a SOAP web service: each remote operation gets a blocking function that calls
' Invoke and casts element 0 of the result array to the declared type, plus event-based async
' overloads that call InvokeAsync. On the async path, one callback delegate per operation is
' created on first use, stored in a field and reused. When a request finishes, the base class
' calls that delegate, which repackages the InvokeCompletedEventArgs into an operation-specific
' args object and raises the matching Completed event. Invoke and InvokeAsync find serialization
' metadata by the method-name string, so each string must name a method in this class that carries
' a SoapDocumentMethod attribute. Each argument array must also list its values in that method's
' parameter order.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sige3ws
    
    Partial Public Class SIGE3WebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback for the DsGetListaEscaloes operation. arg arrives typed as Object, so it is
        ''' cast to InvokeCompletedEventArgs, and that object's Results, Error, Cancelled and
        ''' UserState are handed on unchanged to the operation's own event args type.
        ''' </summary>
        Private Sub OnDsGetListaEscaloesOperationCompleted(ByVal arg As Object)
            ' DsGetListaEscaloesCompletedEvent is the backing delegate field VB generates for the
            ' DsGetListaEscaloesCompleted event. It is Nothing while nobody has subscribed, and in
            ' that case the completion is dropped without building any event args.
            If (Not (Me.DsGetListaEscaloesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed on as the raw array and not unwrapped here. A failed or
                ' cancelled call still raises the event, with Error or Cancelled set in place of a
                ' usable result.
                RaiseEvent DsGetListaEscaloesCompleted(Me, New DsGetListaEscaloesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DsGetRefeicoes", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DsGetRefeicoes(ByVal UtilizadorID As Long, ByVal DataInicio As Date, ByVal DataFim As Date) As System.Data.DataSet
            ' Blocks until the response arrives. Invoke uses the string DsGetRefeicoes to look up
            ' this function's SOAP attribute and parameter metadata, then serializes the three
            ' values in array order. DataInicio and DataFim are sent as given, with no check here
            ' that the start precedes the end. A SOAP fault or transport failure surfaces as an
            ' exception rather than as a return value.
            Dim results() As Object = Me.Invoke("DsGetRefeicoes", New Object() {UtilizadorID, DataInicio, DataFim})
            ' Invoke returns the return value at index 0, followed by any out parameters. This
            ' operation has none, so only index 0 is read, and if that element is Nothing the cast
            ' simply yields Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DsGetRefeicoesAsync(ByVal UtilizadorID As Long, ByVal DataInicio As Date, ByVal DataFim As Date)
            ' Forwards with a userState of Nothing. The completion event's UserState is therefore
            ' Nothing, and a caller cannot use it to tell overlapping DsGetRefeicoes calls apart.
            Me.DsGetRefeicoesAsync(UtilizadorID, DataInicio, DataFim, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DsGetRefeicoesAsync(ByVal UtilizadorID As Long, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal userState As Object)
            ' The delegate is built only on the first async call and kept in the field. Every
            ' later call reuses that same instance instead of allocating a new one.
            If (Me.DsGetRefeicoesOperationCompleted Is Nothing) Then
                Me.DsGetRefeicoesOperationCompleted = AddressOf Me.OnDsGetRefeicoesOperationCompleted
            End If
            ' Returns immediately. The request reuses the DsGetRefeicoes metadata of the
            ' synchronous function, and when it finishes the stored delegate receives
            ' InvokeCompletedEventArgs with userState echoed back unchanged.
            Me.InvokeAsync("DsGetRefeicoes", New Object() {UtilizadorID, DataInicio, DataFim}, Me.DsGetRefeicoesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Relays the DsGetRefeicoes completion to subscribers in the same way as the other
        ''' completion callbacks. arg is always cast to InvokeCompletedEventArgs, because that is
        ''' what InvokeAsync hands to the delegate.
        ''' </summary>
        Private Sub OnDsGetRefeicoesOperationCompleted(ByVal arg As Object)
            ' A check against the event's backing field, so the args object is created only when
            ' at least one handler is attached.
            If (Not (Me.DsGetRefeicoesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args wrap the untouched Results array. Whoever handles the event must
                ' inspect Error and Cancelled before trusting the result.
                RaiseEvent DsGetRefeicoesCompleted(Me, New DsGetRefeicoesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DsGetMovimentos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DsGetMovimentos(ByVal UtilizadorID As Long, ByVal tipoConta As ContaTipos, ByVal DataInicio As Date, ByVal DataFim As Date) As System.Data.DataSet
            ' The array order must stay UtilizadorID, tipoConta, DataInicio, DataFim to match this
            ' function's parameters. tipoConta is serialized by the XmlSerializer according to the
            ' ContaTipos type, so its accepted values are fixed by that type.
            Dim results() As Object = Me.Invoke("DsGetMovimentos", New Object() {UtilizadorID, tipoConta, DataInicio, DataFim})
            ' Same unwrapping as the other DataSet query: index 0 is the return value, cast to
            ' DataSet. Nothing passes straight through the cast.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DsGetMovimentosAsync(ByVal UtilizadorID As Long, ByVal tipoConta As ContaTipos, ByVal DataInicio As Date, ByVal DataFim As Date)
            ' The short overload adds only a Nothing user state. All real work happens in the
            ' five-argument overload.
            Me.DsGetMovimentosAsync(UtilizadorID, tipoConta, DataInicio, DataFim, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DsGetMovimentosAsync(ByVal UtilizadorID As Long, ByVal tipoConta As ContaTipos, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal userState As Object)
            ' Lazily fills the DsGetMovimentosOperationCompleted field. Without this step,
            ' InvokeAsync would receive a Nothing callback, and no completion event would ever be
            ' raised.
            If (Me.DsGetMovimentosOperationCompleted Is Nothing) Then
                Me.DsGetMovimentosOperationCompleted = AddressOf Me.OnDsGetMovimentosOperationCompleted
            End If
            ' The four values are boxed into an Object array. Their order must match the
            ' DsGetMovimentos function, because InvokeAsync pairs them with that function's
            ' parameters by position.
            Me.InvokeAsync("DsGetMovimentos", New Object() {UtilizadorID, tipoConta, DataInicio, DataFim}, Me.DsGetMovimentosOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion relay for DsGetMovimentos. It runs once per finished async request, whether
        ''' that request succeeded, failed or was cancelled.
        ''' </summary>
        Private Sub OnDsGetMovimentosOperationCompleted(ByVal arg As Object)
            ' No subscribers means no work: the backing field of DsGetMovimentosCompleted is
            ' Nothing until a handler is added.
            If (Not (Me.DsGetMovimentosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies the four completion values into DsGetMovimentosCompletedEventArgs in the
                ' order that constructor takes them: results, error, cancelled flag, user state.
                RaiseEvent DsGetMovimentosCompleted(Me, New DsGetMovimentosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUtilizadorByExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUtilizadorByExternalID(ByVal externalid As String) As WSUtilizador
            ' externalid goes out without any check, so an empty string or Nothing still reaches
            ' the service. With the wrapped style, the parameter name externalid also becomes the
            ' XML element name, so renaming it changes the request the service receives.
            Dim results() As Object = Me.Invoke("GetUtilizadorByExternalID", New Object() {externalid})
            ' Returns the same WSUtilizador type as GetUtilizador, so a user found by external ID
            ' and one found by numeric id can be handled alike.
            Return CType(results(0),WSUtilizador)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUtilizadorByExternalIDAsync(ByVal externalid As String)
            ' Delegates to the two-argument overload with no user state.
            Me.GetUtilizadorByExternalIDAsync(externalid, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUtilizadorByExternalIDAsync(ByVal externalid As String, ByVal userState As Object)
            ' Creates the callback once per proxy instance. The field then keeps pointing at this
            ' instance's OnGetUtilizadorByExternalIDOperationCompleted.
            If (Me.GetUtilizadorByExternalIDOperationCompleted Is Nothing) Then
                Me.GetUtilizadorByExternalIDOperationCompleted = AddressOf Me.OnGetUtilizadorByExternalIDOperationCompleted
            End If
            ' Single-element argument array. The completion is reported through
            ' GetUtilizadorByExternalIDCompleted, never through a return value.
            Me.InvokeAsync("GetUtilizadorByExternalID", New Object() {externalid}, Me.GetUtilizadorByExternalIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the generic completion data into GetUtilizadorByExternalIDCompletedEventArgs
        ''' for subscribers.
        ''' </summary>
        Private Sub OnGetUtilizadorByExternalIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUtilizadorByExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are forwarded as received, so a fault from the service
                ' reaches handlers here instead of being thrown.
                RaiseEvent GetUtilizadorByExternalIDCompleted(Me, New GetUtilizadorByExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCiclo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCiclo(ByVal id As Long) As WSCiclo
            ' Looks up a WSCiclo by its Long id. The value is sent as the only child of the
            ' wrapped GetCiclo request element.
            Dim results() As Object = Me.Invoke("GetCiclo", New Object() {id})
            ' Index 0 holds the deserialized WSCiclo, or Nothing when the response carries none.
            Return CType(results(0),WSCiclo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetCicloAsync(ByVal id As Long)
            ' No user state: concurrent GetCiclo calls made through this overload all report
            ' UserState as Nothing.
            Me.GetCicloAsync(id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCicloAsync(ByVal id As Long, ByVal userState As Object)
            ' Same lazy one-time delegate setup as the other async overloads, scoped to GetCiclo.
            If (Me.GetCicloOperationCompleted Is Nothing) Then
                Me.GetCicloOperationCompleted = AddressOf Me.OnGetCicloOperationCompleted
            End If
            ' The name GetCiclo must match the synchronous function above, because InvokeAsync
            ' reads that function's SOAP attribute.
            Me.InvokeAsync("GetCiclo", New Object() {id}, Me.GetCicloOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetCicloCompleted with the outcome of an async GetCiclo call.
        ''' </summary>
        Private Sub OnGetCicloOperationCompleted(ByVal arg As Object)
            ' Skips the work when GetCicloCompleted has no handlers attached.
            If (Not (Me.GetCicloCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is passed through untouched, and reading the WSCiclo out
                ' of it is not done here.
                RaiseEvent GetCicloCompleted(Me, New GetCicloCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDisciplina", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDisciplina(ByVal id As Long) As WSDisciplina
            ' Fetches a WSDisciplina by id with a blocking call. Faults propagate as exceptions to
            ' the caller.
            Dim results() As Object = Me.Invoke("GetDisciplina", New Object() {id})
            ' Casts element 0 to WSDisciplina. With Option Strict Off, this CType is the only
            ' typing step applied to the result.
            Return CType(results(0),WSDisciplina)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetDisciplinaAsync(ByVal id As Long)
            ' Convenience overload that passes Nothing as the user state.
            Me.GetDisciplinaAsync(id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetDisciplinaAsync(ByVal id As Long, ByVal userState As Object)
            ' The callback field for GetDisciplina stays Nothing until the first async request.
            If (Me.GetDisciplinaOperationCompleted Is Nothing) Then
                Me.GetDisciplinaOperationCompleted = AddressOf Me.OnGetDisciplinaOperationCompleted
            End If
            ' Starts the request and returns at once. The outcome is reported only through
            ' GetDisciplinaCompleted.
            Me.InvokeAsync("GetDisciplina", New Object() {id}, Me.GetDisciplinaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Bridges the base class callback to the GetDisciplinaCompleted event.
        ''' </summary>
        Private Sub OnGetDisciplinaOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDisciplinaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds GetDisciplinaCompletedEventArgs from the four completion values,
                ' unchanged.
                RaiseEvent GetDisciplinaCompleted(Me, New GetDisciplinaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetEscalao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetEscalao(ByVal id As Long) As WSEscalao
            ' Reads one WSEscalao by id. SetEscalao further down assigns an escalao to a user by
            ' id, using the same Long id type.
            Dim results() As Object = Me.Invoke("GetEscalao", New Object() {id})
            ' Element 0 is cast to WSEscalao, and Nothing passes through the cast.
            Return CType(results(0),WSEscalao)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetEscalaoAsync(ByVal id As Long)
            ' Adds a Nothing user state and forwards.
            Me.GetEscalaoAsync(id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetEscalaoAsync(ByVal id As Long, ByVal userState As Object)
            ' One-time creation of the GetEscalao completion delegate.
            If (Me.GetEscalaoOperationCompleted Is Nothing) Then
                Me.GetEscalaoOperationCompleted = AddressOf Me.OnGetEscalaoOperationCompleted
            End If
            ' Argument order and operation name mirror the synchronous GetEscalao function.
            Me.InvokeAsync("GetEscalao", New Object() {id}, Me.GetEscalaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for GetEscalao. It does nothing unless the event has subscribers.
        ''' </summary>
        Private Sub OnGetEscalaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetEscalaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised even for failed calls, with Error set.
                RaiseEvent GetEscalaoCompleted(Me, New GetEscalaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetHorario", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHorario(ByVal id As Long) As WSHorario
            ' Blocking fetch of a WSHorario by id.
            Dim results() As Object = Me.Invoke("GetHorario", New Object() {id})
            ' Element 0 is cast to WSHorario.
            Return CType(results(0),WSHorario)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetHorarioAsync(ByVal id As Long)
            ' Nothing is passed as the user state.
            Me.GetHorarioAsync(id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetHorarioAsync(ByVal id As Long, ByVal userState As Object)
            ' The delegate is cached in a field, so repeated GetHorarioAsync calls share one
            ' callback.
            If (Me.GetHorarioOperationCompleted Is Nothing) Then
                Me.GetHorarioOperationCompleted = AddressOf Me.OnGetHorarioOperationCompleted
            End If
            ' Sends id as the single wrapped parameter of GetHorario.
            Me.InvokeAsync("GetHorario", New Object() {id}, Me.GetHorarioOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Relays GetHorario completions to GetHorarioCompleted handlers.
        ''' </summary>
        Private Sub OnGetHorarioOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetHorarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copies Results, Error, Cancelled and UserState into the typed args.
                RaiseEvent GetHorarioCompleted(Me, New GetHorarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUtilizadorGrupo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUtilizadorGrupo(ByVal id As Long) As WSUtilizadorGrupo
            ' Blocking fetch of a WSUtilizadorGrupo by id.
            Dim results() As Object = Me.Invoke("GetUtilizadorGrupo", New Object() {id})
            ' Element 0 is cast to WSUtilizadorGrupo.
            Return CType(results(0),WSUtilizadorGrupo)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUtilizadorGrupoAsync(ByVal id As Long)
            ' Forwards with no user state.
            Me.GetUtilizadorGrupoAsync(id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUtilizadorGrupoAsync(ByVal id As Long, ByVal userState As Object)
            ' Lazy setup of the GetUtilizadorGrupo callback.
            If (Me.GetUtilizadorGrupoOperationCompleted Is Nothing) Then
                Me.GetUtilizadorGrupoOperationCompleted = AddressOf Me.OnGetUtilizadorGrupoOperationCompleted
            End If
            ' The operation name must match the synchronous function's name exactly.
            Me.InvokeAsync("GetUtilizadorGrupo", New Object() {id}, Me.GetUtilizadorGrupoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetUtilizadorGrupoCompleted when handlers exist.
        ''' </summary>
        Private Sub OnGetUtilizadorGrupoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUtilizadorGrupoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Failures arrive as Error in the event args, not as exceptions.
                RaiseEvent GetUtilizadorGrupoCompleted(Me, New GetUtilizadorGrupoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTurma", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTurma(ByVal id As Long) As WSTurma
            ' Blocking fetch of a WSTurma by id. The same Long ids are what
            ' UtilizadorAdicionarTurma and UtilizadorRemoverTurma take as TurmaID.
            Dim results() As Object = Me.Invoke("GetTurma", New Object() {id})
            ' Element 0 is cast to WSTurma.
            Return CType(results(0),WSTurma)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetTurmaAsync(ByVal id As Long)
            ' Forwards with a Nothing user state.
            Me.GetTurmaAsync(id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetTurmaAsync(ByVal id As Long, ByVal userState As Object)
            ' Creates the GetTurma callback once and keeps it.
            If (Me.GetTurmaOperationCompleted Is Nothing) Then
                Me.GetTurmaOperationCompleted = AddressOf Me.OnGetTurmaOperationCompleted
            End If
            ' Single-element argument array for GetTurma.
            Me.InvokeAsync("GetTurma", New Object() {id}, Me.GetTurmaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion relay for GetTurma.
        ''' </summary>
        Private Sub OnGetTurmaOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTurmaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Typed args are built from the untouched completion values.
                RaiseEvent GetTurmaCompleted(Me, New GetTurmaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProduto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProduto(ByVal id As Long) As WSProduto
            ' Blocking fetch of a WSProduto by numeric id. GetByCodigo and GetByExternalID return
            ' the same type, looked up by a string instead.
            Dim results() As Object = Me.Invoke("GetProduto", New Object() {id})
            ' Element 0 is cast to WSProduto.
            Return CType(results(0),WSProduto)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetProdutoAsync(ByVal id As Long)
            ' Forwards with no user state.
            Me.GetProdutoAsync(id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProdutoAsync(ByVal id As Long, ByVal userState As Object)
            ' Lazy, one-time GetProduto delegate setup.
            If (Me.GetProdutoOperationCompleted Is Nothing) Then
                Me.GetProdutoOperationCompleted = AddressOf Me.OnGetProdutoOperationCompleted
            End If
            ' Sends id under the GetProduto operation.
            Me.InvokeAsync("GetProduto", New Object() {id}, Me.GetProdutoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetProdutoCompleted for finished async calls.
        ''' </summary>
        Private Sub OnGetProdutoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProdutoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the four completion values on, unchanged.
                RaiseEvent GetProdutoCompleted(Me, New GetProdutoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetByCodigo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetByCodigo(ByVal codigo As String) As WSProduto
            ' Looks up a WSProduto by the string codigo. The string is sent as is, and because the
            ' parameter name becomes the wrapped element name, renaming codigo alters the request.
            Dim results() As Object = Me.Invoke("GetByCodigo", New Object() {codigo})
            ' Element 0 is cast to WSProduto. Nothing is returned when the response has no
            ' product.
            Return CType(results(0),WSProduto)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetByCodigoAsync(ByVal codigo As String)
            ' Adds a Nothing user state.
            Me.GetByCodigoAsync(codigo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetByCodigoAsync(ByVal codigo As String, ByVal userState As Object)
            ' One delegate per proxy instance for GetByCodigo completions.
            If (Me.GetByCodigoOperationCompleted Is Nothing) Then
                Me.GetByCodigoOperationCompleted = AddressOf Me.OnGetByCodigoOperationCompleted
            End If
            ' Operation GetByCodigo with the code string as its only argument.
            Me.InvokeAsync("GetByCodigo", New Object() {codigo}, Me.GetByCodigoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Relays GetByCodigo completions.
        ''' </summary>
        Private Sub OnGetByCodigoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetByCodigoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled travel inside the event args.
                RaiseEvent GetByCodigoCompleted(Me, New GetByCodigoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetByExternalID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetByExternalID(ByVal codigo As String) As WSProduto
            ' Sends the string, under the element name codigo, to the GetByExternalID operation.
            ' It shares its signature and return type with GetByCodigo, so only the operation name
            ' tells the two apart.
            Dim results() As Object = Me.Invoke("GetByExternalID", New Object() {codigo})
            ' Element 0 is cast to WSProduto.
            Return CType(results(0),WSProduto)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetByExternalIDAsync(ByVal codigo As String)
            ' Forwards with no user state.
            Me.GetByExternalIDAsync(codigo, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetByExternalIDAsync(ByVal codigo As String, ByVal userState As Object)
            ' Creates the GetByExternalID callback on first use.
            If (Me.GetByExternalIDOperationCompleted Is Nothing) Then
                Me.GetByExternalIDOperationCompleted = AddressOf Me.OnGetByExternalIDOperationCompleted
            End If
            ' The operation name string must stay in step with the synchronous function's name.
            Me.InvokeAsync("GetByExternalID", New Object() {codigo}, Me.GetByExternalIDOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetByExternalIDCompleted for finished async calls.
        ''' </summary>
        Private Sub OnGetByExternalIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetByExternalIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds GetByExternalIDCompletedEventArgs from the raw completion values.
                RaiseEvent GetByExternalIDCompleted(Me, New GetByExternalIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetUtilizador", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUtilizador(ByVal id As Long) As WSUtilizador
            ' Blocking fetch of a WSUtilizador by numeric id, the counterpart of
            ' GetUtilizadorByExternalID.
            Dim results() As Object = Me.Invoke("GetUtilizador", New Object() {id})
            ' Element 0 is cast to WSUtilizador.
            Return CType(results(0),WSUtilizador)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUtilizadorAsync(ByVal id As Long)
            ' Forwards with a Nothing user state.
            Me.GetUtilizadorAsync(id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUtilizadorAsync(ByVal id As Long, ByVal userState As Object)
            ' Lazy one-time setup of the GetUtilizador callback.
            If (Me.GetUtilizadorOperationCompleted Is Nothing) Then
                Me.GetUtilizadorOperationCompleted = AddressOf Me.OnGetUtilizadorOperationCompleted
            End If
            ' Sends id as the single wrapped parameter.
            Me.InvokeAsync("GetUtilizador", New Object() {id}, Me.GetUtilizadorOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Relays GetUtilizador completions to subscribers.
        ''' </summary>
        Private Sub OnGetUtilizadorOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUtilizadorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array goes into the typed args unchanged.
                RaiseEvent GetUtilizadorCompleted(Me, New GetUtilizadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetEscalao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetEscalao(ByVal UtilizadorID As Long, ByVal EscalaoID As Long) As ResultOfBoolean
            ' Asks the service to change data rather than read it. Whatever outcome the service
            ' reports inside ResultOfBoolean is returned as is, and only a fault or a transport
            ' error throws.
            Dim results() As Object = Me.Invoke("SetEscalao", New Object() {UtilizadorID, EscalaoID})
            ' Element 0 is cast to ResultOfBoolean. A Nothing here means the response held no
            ' result object.
            Return CType(results(0),ResultOfBoolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SetEscalaoAsync(ByVal UtilizadorID As Long, ByVal EscalaoID As Long)
            ' Forwards with no user state, so overlapping SetEscalao calls cannot be told apart in
            ' their completion events.
            Me.SetEscalaoAsync(UtilizadorID, EscalaoID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SetEscalaoAsync(ByVal UtilizadorID As Long, ByVal EscalaoID As Long, ByVal userState As Object)
            ' Creates the SetEscalao callback on the first async request.
            If (Me.SetEscalaoOperationCompleted Is Nothing) Then
                Me.SetEscalaoOperationCompleted = AddressOf Me.OnSetEscalaoOperationCompleted
            End If
            ' The order must stay UtilizadorID then EscalaoID to match the synchronous SetEscalao
            ' function.
            Me.InvokeAsync("SetEscalao", New Object() {UtilizadorID, EscalaoID}, Me.SetEscalaoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises SetEscalaoCompleted once the change request finishes.
        ''' </summary>
        Private Sub OnSetEscalaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetEscalaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A rejected change and a failed call look different here: the first arrives
                ' inside Results, the second as Error.
                RaiseEvent SetEscalaoCompleted(Me, New SetEscalaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UtilizadorAdicionarTurma", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UtilizadorAdicionarTurma(ByVal UtilizadorID As Long, ByVal TurmaID As Long) As ResultOfBoolean
            ' Both IDs are Long and the array is typed Object, so swapping them compiles and
            ' serializes without complaint, while sending each value under the other's element
            ' name.
            Dim results() As Object = Me.Invoke("UtilizadorAdicionarTurma", New Object() {UtilizadorID, TurmaID})
            ' Element 0 is cast to ResultOfBoolean, and the service's verdict is returned
            ' unexamined.
            Return CType(results(0),ResultOfBoolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UtilizadorAdicionarTurmaAsync(ByVal UtilizadorID As Long, ByVal TurmaID As Long)
            ' Forwards with a Nothing user state.
            Me.UtilizadorAdicionarTurmaAsync(UtilizadorID, TurmaID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UtilizadorAdicionarTurmaAsync(ByVal UtilizadorID As Long, ByVal TurmaID As Long, ByVal userState As Object)
            ' Lazy one-time creation of the UtilizadorAdicionarTurma callback.
            If (Me.UtilizadorAdicionarTurmaOperationCompleted Is Nothing) Then
                Me.UtilizadorAdicionarTurmaOperationCompleted = AddressOf Me.OnUtilizadorAdicionarTurmaOperationCompleted
            End If
            ' The argument order UtilizadorID, TurmaID mirrors the synchronous function.
            Me.InvokeAsync("UtilizadorAdicionarTurma", New Object() {UtilizadorID, TurmaID}, Me.UtilizadorAdicionarTurmaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Relays UtilizadorAdicionarTurma completions to subscribers.
        ''' </summary>
        Private Sub OnUtilizadorAdicionarTurmaOperationCompleted(ByVal arg As Object)
            If (Not (Me.UtilizadorAdicionarTurmaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed on unchanged.
                RaiseEvent UtilizadorAdicionarTurmaCompleted(Me, New UtilizadorAdicionarTurmaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UtilizadorRemoverTurma", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UtilizadorRemoverTurma(ByVal UtilizadorID As Long, ByVal TurmaID As Long) As ResultOfBoolean
            ' Same signature and argument order as UtilizadorAdicionarTurma, so only the operation
            ' name decides whether the turma link is added or removed.
            Dim results() As Object = Me.Invoke("UtilizadorRemoverTurma", New Object() {UtilizadorID, TurmaID})
            ' Element 0 is cast to ResultOfBoolean and returned without inspection.
            Return CType(results(0),ResultOfBoolean)
        End Function
        
    End Class
    
End Namespace
