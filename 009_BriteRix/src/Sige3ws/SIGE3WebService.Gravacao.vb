' Client-side SOAP proxy for a set of remote operations, each exposed both as a blocking call and
' as an event-based asynchronous pair. A blocking method packs its arguments into an Object array
' in declared order and hands it to the base class Invoke, which serializes a document/literal
' wrapped request, sends it, and returns the deserialized outputs, of which element 0 is cast to
' the method's return type. An Async method lazily creates a per-operation callback delegate,
' starts InvokeAsync, and the callback later unpacks the InvokeCompletedEventArgs and raises the
' matching Completed event. A handler must be attached to that event before the Async call
' completes, or the outcome, errors included, is dropped.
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
        
        ''' <summary>
        ''' The first argument is the SOAPAction header value; Literal use with Wrapped style means
        ''' the parameters travel as child elements named after the VB parameter names, inside an
        ''' element named after the operation in the tempuri.org namespace. Renaming a parameter or
        ''' changing a namespace here changes the XML on the wire and will no longer match what the
        ''' service expects.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MarkDocumentosAsExported", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub MarkDocumentosAsExported(ByVal ExportedIDs() As Long)
            ' Invoke finds this method's metadata by the string name, so the string must stay
            ' identical to the VB method name. The array must list arguments in the same order as
            ' the method's parameters. The returned array is ignored because the operation has no
            ' result; a SOAP fault surfaces here as an exception thrown to the caller.
            Me.Invoke("MarkDocumentosAsExported", New Object() {ExportedIDs})
        End Sub
        
        ''' <summary>
        ''' Convenience overload passing Nothing as userState, so callers cannot tell overlapping
        ''' calls apart by state in the completion event.
        ''' </summary>
        Public Overloads Sub MarkDocumentosAsExportedAsync(ByVal ExportedIDs() As Long)
            Me.MarkDocumentosAsExportedAsync(ExportedIDs, Nothing)
        End Sub
        
        Public Overloads Sub MarkDocumentosAsExportedAsync(ByVal ExportedIDs() As Long, ByVal userState As Object)
            ' The callback delegate is created once per proxy instance and reused on later calls;
            ' if two threads race here, each assigns an equivalent delegate, so the outcome is the
            ' same.
            If (Me.MarkDocumentosAsExportedOperationCompleted Is Nothing) Then
                Me.MarkDocumentosAsExportedOperationCompleted = AddressOf Me.OnMarkDocumentosAsExportedOperationCompleted
            End If
            ' Returns immediately; the base class invokes the callback when the response arrives,
            ' marshalled through the synchronization context captured at this call, so a UI caller
            ' gets its event on the UI thread.
            Me.InvokeAsync("MarkDocumentosAsExported", New Object() {ExportedIDs}, Me.MarkDocumentosAsExportedOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback with the SendOrPostCallback signature, which is why the argument
        ''' arrives typed as Object.
        ''' </summary>
        Private Sub OnMarkDocumentosAsExportedOperationCompleted(ByVal arg As Object)
            ' MarkDocumentosAsExportedCompletedEvent is the hidden backing field VB generates for
            ' the event; it is Nothing when no handler is attached, and then nothing is raised, so
            ' a failed call goes unnoticed.
            If (Not (Me.MarkDocumentosAsExportedCompletedEvent) Is Nothing) Then
                ' The base class always passes InvokeCompletedEventArgs to this callback, so this
                ' cast does not fail for calls started from the Async method above.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A plain AsyncCompletedEventArgs carries only error, cancellation and state,
                ' because this operation returns nothing; every other operation here wraps
                ' invokeArgs.Results in its own args type.
                RaiseEvent MarkDocumentosAsExportedCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The return value is declared base64Binary, so the image bytes arrive as base64 text
        ''' inside the XML and XmlSerializer decodes them back into a byte array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetImagemProduto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetImagemProduto(ByVal produto As WSProduto) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The produto object is serialized by XmlSerializer according to the WSProduto type's
            ' public members and attributes; results holds the response's output values, with the
            ' return value at index 0.
            Dim results() As Object = Me.Invoke("GetImagemProduto", New Object() {produto})
            ' If the response leaves the value absent, results(0) is Nothing and the cast yields
            ' Nothing, so callers should check the array before using it.
            Return CType(results(0),Byte())
        End Function
        
        Public Overloads Sub GetImagemProdutoAsync(ByVal produto As WSProduto)
            Me.GetImagemProdutoAsync(produto, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same pattern as MarkDocumentosAsExportedAsync; the completion event is the only way to
        ''' obtain the image bytes from this path.
        ''' </summary>
        Public Overloads Sub GetImagemProdutoAsync(ByVal produto As WSProduto, ByVal userState As Object)
            If (Me.GetImagemProdutoOperationCompleted Is Nothing) Then
                Me.GetImagemProdutoOperationCompleted = AddressOf Me.OnGetImagemProdutoOperationCompleted
            End If
            Me.InvokeAsync("GetImagemProduto", New Object() {produto}, Me.GetImagemProdutoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetImagemProdutoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetImagemProdutoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is forwarded, leaving it to the typed args to read
                ' element 0 as the byte array.
                RaiseEvent GetImagemProdutoCompleted(Me, New GetImagemProdutoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Three parameters are wrapped in order: produto, dataInicio, dataFim; the Date values
        ''' serialize as xs:dateTime elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProdutoIOByProdutoDatas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProdutoIOByProdutoDatas(ByVal produto As WSProduto, ByVal dataInicio As Date, ByVal dataFim As Date) As WSProdutoIO()
            ' Swapping dataInicio and dataFim in this array would silently send them under each
            ' other's element names, since position maps to the method's parameter list.
            Dim results() As Object = Me.Invoke("GetProdutoIOByProdutoDatas", New Object() {produto, dataInicio, dataFim})
            ' An array of WSProdutoIO comes back as element 0; with Option Strict Off the CType is
            ' still explicit, so a type mismatch throws InvalidCastException at this line.
            Return CType(results(0),WSProdutoIO())
        End Function
        
        Public Overloads Sub GetProdutoIOByProdutoDatasAsync(ByVal produto As WSProduto, ByVal dataInicio As Date, ByVal dataFim As Date)
            Me.GetProdutoIOByProdutoDatasAsync(produto, dataInicio, dataFim, Nothing)
        End Sub
        
        ''' <summary>
        ''' The async form takes the same three values plus userState, which is handed back
        ''' untouched in the completed event for correlating overlapping requests.
        ''' </summary>
        Public Overloads Sub GetProdutoIOByProdutoDatasAsync(ByVal produto As WSProduto, ByVal dataInicio As Date, ByVal dataFim As Date, ByVal userState As Object)
            If (Me.GetProdutoIOByProdutoDatasOperationCompleted Is Nothing) Then
                Me.GetProdutoIOByProdutoDatasOperationCompleted = AddressOf Me.OnGetProdutoIOByProdutoDatasOperationCompleted
            End If
            Me.InvokeAsync("GetProdutoIOByProdutoDatas", New Object() {produto, dataInicio, dataFim}, Me.GetProdutoIOByProdutoDatasOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProdutoIOByProdutoDatasOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProdutoIOByProdutoDatasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProdutoIOByProdutoDatasCompleted(Me, New GetProdutoIOByProdutoDatasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes an Integer and a String and returns a Boolean; both arguments go out as wrapped
        ''' literal elements named processo and ExternalID.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ActualizarChaveUtilizador", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActualizarChaveUtilizador(ByVal processo As Integer, ByVal ExternalID As String) As Boolean
            Dim results() As Object = Me.Invoke("ActualizarChaveUtilizador", New Object() {processo, ExternalID})
            ' results(0) holds a boxed Boolean from the deserialized response, and CType unboxes
            ' it.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub ActualizarChaveUtilizadorAsync(ByVal processo As Integer, ByVal ExternalID As String)
            Me.ActualizarChaveUtilizadorAsync(processo, ExternalID, Nothing)
        End Sub
        
        Public Overloads Sub ActualizarChaveUtilizadorAsync(ByVal processo As Integer, ByVal ExternalID As String, ByVal userState As Object)
            If (Me.ActualizarChaveUtilizadorOperationCompleted Is Nothing) Then
                Me.ActualizarChaveUtilizadorOperationCompleted = AddressOf Me.OnActualizarChaveUtilizadorOperationCompleted
            End If
            ' Arguments are packed in the same order as in the blocking method; serialization
            ' still uses the metadata of ActualizarChaveUtilizador, found by this string.
            Me.InvokeAsync("ActualizarChaveUtilizador", New Object() {processo, ExternalID}, Me.ActualizarChaveUtilizadorOperationCompleted, userState)
        End Sub
        
        Private Sub OnActualizarChaveUtilizadorOperationCompleted(ByVal arg As Object)
            If (Not (Me.ActualizarChaveUtilizadorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ActualizarChaveUtilizadorCompleted(Me, New ActualizarChaveUtilizadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The Novo flag is passed through unchanged beside the entity; the proxy gives it no
        ''' meaning of its own, and whatever it selects happens on the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvarAno", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SalvarAno(ByVal ano As WSAno, ByVal Novo As Boolean) As ResultOfInt64
            ' Both the WSAno object and the Boolean are serialized into one request; the
            ' ResultOfInt64 returned is taken as is, with no inspection on this side.
            Dim results() As Object = Me.Invoke("SalvarAno", New Object() {ano, Novo})
            Return CType(results(0),ResultOfInt64)
        End Function
        
        Public Overloads Sub SalvarAnoAsync(ByVal ano As WSAno, ByVal Novo As Boolean)
            Me.SalvarAnoAsync(ano, Novo, Nothing)
        End Sub
        
        ''' <summary>
        ''' Shares its callback field with no other operation; each operation here keeps its own
        ''' delegate and event so completions cannot cross over.
        ''' </summary>
        Public Overloads Sub SalvarAnoAsync(ByVal ano As WSAno, ByVal Novo As Boolean, ByVal userState As Object)
            If (Me.SalvarAnoOperationCompleted Is Nothing) Then
                Me.SalvarAnoOperationCompleted = AddressOf Me.OnSalvarAnoOperationCompleted
            End If
            Me.InvokeAsync("SalvarAno", New Object() {ano, Novo}, Me.SalvarAnoOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvarAnoOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvarAnoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' SalvarAnoCompletedEventArgs receives the raw Results array plus error,
                ' cancellation and userState from the base class.
                RaiseEvent SalvarAnoCompleted(Me, New SalvarAnoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as SalvarAno, with a WSDisciplina entity and a ResultOfInt64 reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvarDisciplina", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SalvarDisciplina(ByVal disciplina As WSDisciplina, ByVal Novo As Boolean) As ResultOfInt64
            Dim results() As Object = Me.Invoke("SalvarDisciplina", New Object() {disciplina, Novo})
            Return CType(results(0),ResultOfInt64)
        End Function
        
        Public Overloads Sub SalvarDisciplinaAsync(ByVal disciplina As WSDisciplina, ByVal Novo As Boolean)
            Me.SalvarDisciplinaAsync(disciplina, Novo, Nothing)
        End Sub
        
        Public Overloads Sub SalvarDisciplinaAsync(ByVal disciplina As WSDisciplina, ByVal Novo As Boolean, ByVal userState As Object)
            If (Me.SalvarDisciplinaOperationCompleted Is Nothing) Then
                Me.SalvarDisciplinaOperationCompleted = AddressOf Me.OnSalvarDisciplinaOperationCompleted
            End If
            Me.InvokeAsync("SalvarDisciplina", New Object() {disciplina, Novo}, Me.SalvarDisciplinaOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvarDisciplinaOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvarDisciplinaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SalvarDisciplinaCompleted(Me, New SalvarDisciplinaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The foto parameter carries base64Binary, so the photo bytes go out as base64 text and
        ''' grow by about a third in the message, for example a 3000-byte image becomes 4000
        ''' characters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AlterarFoto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AlterarFoto(ByVal UtilizadorID As Long, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal foto() As Byte) As ResultOfInt64
            Dim results() As Object = Me.Invoke("AlterarFoto", New Object() {UtilizadorID, foto})
            Return CType(results(0),ResultOfInt64)
        End Function
        
        Public Overloads Sub AlterarFotoAsync(ByVal UtilizadorID As Long, ByVal foto() As Byte)
            Me.AlterarFotoAsync(UtilizadorID, foto, Nothing)
        End Sub
        
        ''' <summary>
        ''' The async parameters lack the base64Binary attribute, but InvokeAsync serializes using
        ''' the metadata of the blocking AlterarFoto method named by the string, so the encoding is
        ''' the same.
        ''' </summary>
        Public Overloads Sub AlterarFotoAsync(ByVal UtilizadorID As Long, ByVal foto() As Byte, ByVal userState As Object)
            If (Me.AlterarFotoOperationCompleted Is Nothing) Then
                Me.AlterarFotoOperationCompleted = AddressOf Me.OnAlterarFotoOperationCompleted
            End If
            Me.InvokeAsync("AlterarFoto", New Object() {UtilizadorID, foto}, Me.AlterarFotoOperationCompleted, userState)
        End Sub
        
        Private Sub OnAlterarFotoOperationCompleted(ByVal arg As Object)
            If (Not (Me.AlterarFotoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and cancellation from the base class flow into the args unchanged; a
                ' handler should check Error before reading any result.
                RaiseEvent AlterarFotoCompleted(Me, New AlterarFotoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same save pattern for a WSEscalao entity, returning ResultOfInt64.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvarEscalao", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SalvarEscalao(ByVal escalao As WSEscalao, ByVal Novo As Boolean) As ResultOfInt64
            Dim results() As Object = Me.Invoke("SalvarEscalao", New Object() {escalao, Novo})
            Return CType(results(0),ResultOfInt64)
        End Function
        
        Public Overloads Sub SalvarEscalaoAsync(ByVal escalao As WSEscalao, ByVal Novo As Boolean)
            Me.SalvarEscalaoAsync(escalao, Novo, Nothing)
        End Sub
        
        Public Overloads Sub SalvarEscalaoAsync(ByVal escalao As WSEscalao, ByVal Novo As Boolean, ByVal userState As Object)
            If (Me.SalvarEscalaoOperationCompleted Is Nothing) Then
                Me.SalvarEscalaoOperationCompleted = AddressOf Me.OnSalvarEscalaoOperationCompleted
            End If
            ' Arguments are escalao then Novo, matching SalvarEscalao's parameter order.
            Me.InvokeAsync("SalvarEscalao", New Object() {escalao, Novo}, Me.SalvarEscalaoOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvarEscalaoOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvarEscalaoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SalvarEscalaoCompleted(Me, New SalvarEscalaoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same save pattern for a single WSHorario, returning ResultOfInt64.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvarHorario", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SalvarHorario(ByVal horario As WSHorario, ByVal Novo As Boolean) As ResultOfInt64
            Dim results() As Object = Me.Invoke("SalvarHorario", New Object() {horario, Novo})
            Return CType(results(0),ResultOfInt64)
        End Function
        
        Public Overloads Sub SalvarHorarioAsync(ByVal horario As WSHorario, ByVal Novo As Boolean)
            Me.SalvarHorarioAsync(horario, Novo, Nothing)
        End Sub
        
        Public Overloads Sub SalvarHorarioAsync(ByVal horario As WSHorario, ByVal Novo As Boolean, ByVal userState As Object)
            If (Me.SalvarHorarioOperationCompleted Is Nothing) Then
                Me.SalvarHorarioOperationCompleted = AddressOf Me.OnSalvarHorarioOperationCompleted
            End If
            Me.InvokeAsync("SalvarHorario", New Object() {horario, Novo}, Me.SalvarHorarioOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvarHorarioOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvarHorarioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SalvarHorarioCompleted(Me, New SalvarHorarioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the single save, this operation also sends an array of Long identifiers and
        ''' returns ResultOfBoolean instead of ResultOfInt64.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvarHorarioMultiUtilizador", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SalvarHorarioMultiUtilizador(ByVal horario As WSHorario, ByVal utilizadores() As Long, ByVal Novo As Boolean) As ResultOfBoolean
            ' The utilizadores array is serialized as a repeated sequence inside its own wrapper
            ' element; it sits in the middle of the argument list, so its position here must stay
            ' second.
            Dim results() As Object = Me.Invoke("SalvarHorarioMultiUtilizador", New Object() {horario, utilizadores, Novo})
            Return CType(results(0),ResultOfBoolean)
        End Function
        
        Public Overloads Sub SalvarHorarioMultiUtilizadorAsync(ByVal horario As WSHorario, ByVal utilizadores() As Long, ByVal Novo As Boolean)
            Me.SalvarHorarioMultiUtilizadorAsync(horario, utilizadores, Novo, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState comes last in every async overload, after all operation arguments, and is
        ''' never sent to the server.
        ''' </summary>
        Public Overloads Sub SalvarHorarioMultiUtilizadorAsync(ByVal horario As WSHorario, ByVal utilizadores() As Long, ByVal Novo As Boolean, ByVal userState As Object)
            If (Me.SalvarHorarioMultiUtilizadorOperationCompleted Is Nothing) Then
                Me.SalvarHorarioMultiUtilizadorOperationCompleted = AddressOf Me.OnSalvarHorarioMultiUtilizadorOperationCompleted
            End If
            Me.InvokeAsync("SalvarHorarioMultiUtilizador", New Object() {horario, utilizadores, Novo}, Me.SalvarHorarioMultiUtilizadorOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvarHorarioMultiUtilizadorOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvarHorarioMultiUtilizadorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args type is specific to this operation, because its result type
                ' differs from the single-horario save.
                RaiseEvent SalvarHorarioMultiUtilizadorCompleted(Me, New SalvarHorarioMultiUtilizadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same save pattern for a WSTurma entity, returning ResultOfInt64.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvarTurma", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SalvarTurma(ByVal turma As WSTurma, ByVal Novo As Boolean) As ResultOfInt64
            Dim results() As Object = Me.Invoke("SalvarTurma", New Object() {turma, Novo})
            Return CType(results(0),ResultOfInt64)
        End Function
        
        Public Overloads Sub SalvarTurmaAsync(ByVal turma As WSTurma, ByVal Novo As Boolean)
            Me.SalvarTurmaAsync(turma, Novo, Nothing)
        End Sub
        
        Public Overloads Sub SalvarTurmaAsync(ByVal turma As WSTurma, ByVal Novo As Boolean, ByVal userState As Object)
            If (Me.SalvarTurmaOperationCompleted Is Nothing) Then
                Me.SalvarTurmaOperationCompleted = AddressOf Me.OnSalvarTurmaOperationCompleted
            End If
            ' turma then Novo, in the order of SalvarTurma's parameters.
            Me.InvokeAsync("SalvarTurma", New Object() {turma, Novo}, Me.SalvarTurmaOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvarTurmaOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvarTurmaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SalvarTurmaCompleted(Me, New SalvarTurmaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same save pattern for WSProduto; the same entity type is also sent by GetImagemProduto
        ''' and GetProdutoIOByProdutoDatas.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvarProduto", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SalvarProduto(ByVal produto As WSProduto, ByVal Novo As Boolean) As ResultOfInt64
            Dim results() As Object = Me.Invoke("SalvarProduto", New Object() {produto, Novo})
            Return CType(results(0),ResultOfInt64)
        End Function
        
        Public Overloads Sub SalvarProdutoAsync(ByVal produto As WSProduto, ByVal Novo As Boolean)
            Me.SalvarProdutoAsync(produto, Novo, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegate field is checked and filled on every call, but only the first call per
        ''' instance actually creates it.
        ''' </summary>
        Public Overloads Sub SalvarProdutoAsync(ByVal produto As WSProduto, ByVal Novo As Boolean, ByVal userState As Object)
            If (Me.SalvarProdutoOperationCompleted Is Nothing) Then
                Me.SalvarProdutoOperationCompleted = AddressOf Me.OnSalvarProdutoOperationCompleted
            End If
            Me.InvokeAsync("SalvarProduto", New Object() {produto, Novo}, Me.SalvarProdutoOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvarProdutoOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvarProdutoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SalvarProdutoCompleted(Me, New SalvarProdutoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The spelling SalvarUtilzador is part of the SOAPAction, the wrapper element name and the
        ''' Invoke string, so all three must stay identical to the operation name the service
        ''' exposes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvarUtilzador", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SalvarUtilzador(ByVal utilizador As WSUtilizador, ByVal Novo As Boolean) As ResultOfInt64
            ' The utilizador object and flag are sent as wrapped elements; the reply is a
            ' ResultOfInt64 like the other single-entity saves.
            Dim results() As Object = Me.Invoke("SalvarUtilzador", New Object() {utilizador, Novo})
            Return CType(results(0),ResultOfInt64)
        End Function
        
        Public Overloads Sub SalvarUtilzadorAsync(ByVal utilizador As WSUtilizador, ByVal Novo As Boolean)
            Me.SalvarUtilzadorAsync(utilizador, Novo, Nothing)
        End Sub
        
        ''' <summary>
        ''' The async variant uses the same string, so its request matches the blocking call
        ''' exactly.
        ''' </summary>
        Public Overloads Sub SalvarUtilzadorAsync(ByVal utilizador As WSUtilizador, ByVal Novo As Boolean, ByVal userState As Object)
            If (Me.SalvarUtilzadorOperationCompleted Is Nothing) Then
                Me.SalvarUtilzadorOperationCompleted = AddressOf Me.OnSalvarUtilzadorOperationCompleted
            End If
            Me.InvokeAsync("SalvarUtilzador", New Object() {utilizador, Novo}, Me.SalvarUtilzadorOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvarUtilzadorOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvarUtilzadorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SalvarUtilzadorCompleted(Me, New SalvarUtilzadorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The grupo argument is a WSUtilizadorGrupo, but the wire element and operation are both
        ''' named by SalvarGrupo and the parameter name grupo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SalvarGrupo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SalvarGrupo(ByVal grupo As WSUtilizadorGrupo, ByVal Novo As Boolean) As ResultOfInt64
            Dim results() As Object = Me.Invoke("SalvarGrupo", New Object() {grupo, Novo})
            Return CType(results(0),ResultOfInt64)
        End Function
        
        Public Overloads Sub SalvarGrupoAsync(ByVal grupo As WSUtilizadorGrupo, ByVal Novo As Boolean)
            Me.SalvarGrupoAsync(grupo, Novo, Nothing)
        End Sub
        
        Public Overloads Sub SalvarGrupoAsync(ByVal grupo As WSUtilizadorGrupo, ByVal Novo As Boolean, ByVal userState As Object)
            If (Me.SalvarGrupoOperationCompleted Is Nothing) Then
                Me.SalvarGrupoOperationCompleted = AddressOf Me.OnSalvarGrupoOperationCompleted
            End If
            ' grupo then Novo, mirroring SalvarGrupo's parameters.
            Me.InvokeAsync("SalvarGrupo", New Object() {grupo, Novo}, Me.SalvarGrupoOperationCompleted, userState)
        End Sub
        
        Private Sub OnSalvarGrupoOperationCompleted(ByVal arg As Object)
            If (Not (Me.SalvarGrupoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SalvarGrupoCompleted(Me, New SalvarGrupoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes no arguments; the request is an empty wrapper element and the reply is an array of
        ''' WSAno.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAllAno", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllAno() As WSAno()
            ' New Object(-1) {} is a zero-length array, since VB array bounds are upper indexes
            ' and -1 gives no elements; Invoke still needs an array, not Nothing, for a
            ' parameterless operation.
            Dim results() As Object = Me.Invoke("GetAllAno", New Object(-1) {})
            ' As with the other array returns, a missing result gives Nothing rather than an empty
            ' array.
            Return CType(results(0),WSAno())
        End Function
        
        ''' <summary>
        ''' Parameterless async call; only userState can be supplied.
        ''' </summary>
        Public Overloads Sub GetAllAnoAsync()
            Me.GetAllAnoAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetAllAnoAsync(ByVal userState As Object)
            If (Me.GetAllAnoOperationCompleted Is Nothing) Then
                Me.GetAllAnoOperationCompleted = AddressOf Me.OnGetAllAnoOperationCompleted
            End If
            ' Passes the same zero-length argument array as the blocking call; the completion
            ' arrives through the GetAllAnoOperationCompleted delegate set just above.
            Me.InvokeAsync("GetAllAno", New Object(-1) {}, Me.GetAllAnoOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
