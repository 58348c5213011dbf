Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sige3ws
    
    ''' <summary>
    ''' Completion arguments for the asynchronous SetSaldoManuais call. Every CompletedEventArgs
    ''' class below has this same shape. They differ only in the type Result casts results(0) to,
    ''' and that type has to match what the call actually returns.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SetSaldoManuaisCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the return values of the call, and only index 0 is ever read. On failure this
        ''' array is never indexed, because RaiseExceptionIfNecessary throws before the cast.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can build these arguments. Handlers receive them
        ''' and never construct them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps exception, cancelled and userState and exposes them as Error,
            ' Cancelled and UserState. Reading those never triggers the check in Result.
            MyBase.New(exception, cancelled, userState)
            ' The array reference is stored as passed, not copied. Later changes to that array
            ' show through Result.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResultOfBoolean
            Get
                ' Throws when the call failed (a TargetInvocationException wrapping Error) or was
                ' cancelled (an InvalidOperationException). Handlers should test Error and
                ' Cancelled before reading Result. The same check guards every Result property
                ' below.
                Me.RaiseExceptionIfNecessary
                ' This is a direct cast of the first and only element read. A value of any other
                ' type throws InvalidCastException. A Nothing element comes back as Nothing, so
                ' callers must allow for a null ResultOfBoolean.
                Return CType(Me.results(0),ResultOfBoolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for RetornarSaldoManuais. Result is the same ResultOfBoolean wrapper
    ''' that SetSaldoManuais returns, so once a handler has the value it can treat the two saldo
    ''' calls the same way.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class RetornarSaldoManuaisCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only the constructor below writes this field and nothing replaces it later, so Result
        ''' reads the same array for the life of the object.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The parameters come in the order results, exception, cancelled, userState. The last
        ''' three go straight to the base class, and only the first is kept here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' A Nothing array is stored without any check. The problem only appears later, when
            ' Result gets past the error and cancellation checks and reads index 0, which throws a
            ' NullReferenceException.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResultOfBoolean
            Get
                ' Error is tested before Cancelled. A call that both failed and was cancelled
                ' therefore throws the TargetInvocationException, not the
                ' InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                ' If results is empty and no error is set, this read throws
                ' IndexOutOfRangeException. Elements after index 0 are never looked at.
                Return CType(Me.results(0),ResultOfBoolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result here is a bare Long array, not a wrapper object, so there is no status flag or
    ''' message beside the values. A failure reaches the handler only through Error or Cancelled.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class QuemEstaNaEscolaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Index 0 holds the whole Long array, not its first number.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The whole Long array travels as one element of results. After the cast, Nothing and an
        ''' empty array remain distinct, so callers that loop over Result should check for Nothing
        ''' first.
        ''' </summary>
        Public ReadOnly Property Result() As Long()
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast succeeds only when the stored object is already a Long array. An
                ' Integer array or an Object array of numbers throws InvalidCastException. The
                ' array returned is the stored object itself, so a handler that changes an element
                ' changes what later reads of Result see.
                Return CType(Me.results(0),Long())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for Multa, which also reports through ResultOfBoolean. This class only
    ''' unwraps the wrapper, and the handler reads whatever outcome it carries.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class MultaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Like every constructor in this file, it validates nothing. A results array of the wrong
        ''' length or element type is only noticed when Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResultOfBoolean
            Get
                ' The check throws rather than returning Nothing. A handler that reads Result
                ' without first testing Error needs its own Try block to survive a failed Multa
                ' call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ResultOfBoolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for Venda. It is built and read exactly like the SetSaldoManuais
    ''' arguments, and only the event it serves differs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class VendaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResultOfBoolean
            Get
                ' Nothing is cached. Each read of Result repeats this check and the cast, and two
                ' reads give the same object as long as results(0) has not changed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ResultOfBoolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for AddGroupToUser. Its counterpart RemoveGroupFromUser follows with
    ''' the same ResultOfBoolean shape, so a handler can be shared only through a parameter of the
    ''' common base type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class AddGroupToUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result is the only public way to reach this array, and it always runs the error check
        ''' before indexing.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResultOfBoolean
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast needs a ResultOfBoolean. A ResultOfInt64 or any other wrapper stored at
                ' index 0 throws InvalidCastException, even though the names look alike.
                Return CType(Me.results(0),ResultOfBoolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for RemoveGroupFromUser. Apart from its name it matches
    ''' AddGroupToUserCompletedEventArgs member for member, so an edit to one may need repeating in
    ''' the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class RemoveGroupFromUserCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stores the caller's array reference, the same as every other constructor in this
            ' file.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ResultOfBoolean
            Get
                ' A cancelled RemoveGroupFromUser call throws InvalidOperationException here, so a
                ' handler cannot read a partial result after cancelling.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ResultOfBoolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Paired with the WithoutExternalID class below. Both carry WSAno(), but they are separate
    ''' types with no common base besides AsyncCompletedEventArgs. A handler typed for one cannot be
    ''' attached to the other's event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAllAnoWithExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Index 0 holds a WSAno array, and the outer Object array only carries it.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSAno()
            Get
                Me.RaiseExceptionIfNecessary
                ' The stored value must already be typed as a WSAno array. An Object array holding
                ' WSAno items fails this cast with InvalidCastException.
                Return CType(Me.results(0),WSAno())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The WithoutExternalID twin of the class above. Result has the same WSAno array type, so the
    ''' type alone does not tell a handler which call produced it. The event it was raised on does.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAllAnoWithoutExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The results reference is kept as given, so the WSAno array inside it is the one the
            ' handler later receives.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSAno()
            Get
                Me.RaiseExceptionIfNecessary
                ' On failure the cast is never reached, so whatever results holds is never
                ' returned through Result.
                Return CType(Me.results(0),WSAno())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the WithExternalID Ciclo list. Result is a WSCiclo array and
    ''' follows the same Nothing, empty-array and cast rules as the Ano pair.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetAllCicloWithExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSCiclo()
            Get
                Me.RaiseExceptionIfNecessary
                ' A WSAno or other array stored here fails the cast even if its items look
                ' similar. The element type must be exactly WSCiclo, or a type that can be cast to
                ' it.
                Return CType(Me.results(0),WSCiclo())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' WithoutExternalID counterpart of the Ciclo class above, identical to it apart from the class
    ''' name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetAllCicloWithoutExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSCiclo()
            Get
                Me.RaiseExceptionIfNecessary
                ' When the stored element is Nothing, Nothing is returned, not an empty WSCiclo
                ' array.
                Return CType(Me.results(0),WSCiclo())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the WithExternalID Disciplina list, with the same layout as the Ano
    ''' and Ciclo pairs and a WSDisciplina array as the result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetAllDisciplinaWithExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSDisciplina()
            Get
                ' If the call failed, execution never reaches the cast below, so the contents of
                ' results are not returned.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),WSDisciplina())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The WithoutExternalID Disciplina counterpart. Only the class name separates it from the one
    ''' above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetAllDisciplinaWithoutExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSDisciplina()
            Get
                Me.RaiseExceptionIfNecessary
                ' The same WSDisciplina array cast as the WithExternalID class. A mismatch throws
                ' InvalidCastException only when Result is read, not when the object is built.
                Return CType(Me.results(0),WSDisciplina())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments with a plain Boolean result. CType from Object to Boolean follows
    ''' Visual Basic conversion rules, not a plain unboxing, so a boxed number or the string "True"
    ''' also converts. A stored 2 gives True and a stored 0 gives False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class PassarTodasParaSemTurmaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' A value-type result, unlike the reference-type wrappers elsewhere. See the note on the
        ''' cast below.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                ' This check keeps a failure from reading as False. A failed or cancelled call
                ' throws here and never reaches the conversion below.
                Me.RaiseExceptionIfNecessary
                ' In Visual Basic, CType of a Nothing element to Boolean yields False. A missing
                ' value therefore looks the same as an explicit False here. Error and Cancelled
                ' are the only way to tell a failed call apart.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for SalvarUtilzador2. Its result is the Int64 wrapper, and the handler
    ''' reads the number from that wrapper.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class SalvarUtilzador2CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The results reference is kept as passed, as in every class here.
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Unlike most calls here, this one yields ResultOfInt64 rather than ResultOfBoolean. A
        ''' handler that casts it to the Boolean wrapper fails at run time.
        ''' </summary>
        Public ReadOnly Property Result() As ResultOfInt64
            Get
                ' Failure is reported only by this exception. An Int64 wrapper is never built to
                ' signal an error.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ResultOfInt64)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the WithExternalID Escalao list, a WSEscalao array read through the
    ''' same check-then-cast pattern.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetAllEscalaoWithExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSEscalao()
            Get
                Me.RaiseExceptionIfNecessary
                ' The returned array is the stored object itself, so sorting it in place inside a
                ' handler reorders it for any later reader of Result.
                Return CType(Me.results(0),WSEscalao())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The WithoutExternalID Escalao counterpart, identical apart from its name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetAllEscalaoWithoutExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSEscalao()
            Get
                Me.RaiseExceptionIfNecessary
                ' On a successful call whose stored element is Nothing, this returns Nothing
                ' without raising anything.
                Return CType(Me.results(0),WSEscalao())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the WithExternalID Turma list. Result is a WSTurma array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetAllTurmaWithExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSTurma()
            Get
                Me.RaiseExceptionIfNecessary
                ' The element type must match WSTurma for the cast to succeed. Otherwise
                ' InvalidCastException is raised when Result is read.
                Return CType(Me.results(0),WSTurma())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The WithoutExternalID Turma counterpart of the class above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetAllTurmaWithoutExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSTurma()
            Get
                Me.RaiseExceptionIfNecessary
                ' The error and cancellation checks run before indexing, as they do in every
                ' Result getter in this file.
                Return CType(Me.results(0),WSTurma())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the WithExternalID Utilizador list. Result is a WSUtilizador array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetAllUtilizadorWithExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSUtilizador()
            Get
                Me.RaiseExceptionIfNecessary
                ' A handler that only needs Error or UserState can skip Result entirely and never
                ' triggers this cast.
                Return CType(Me.results(0),WSUtilizador())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The WithoutExternalID Utilizador counterpart of the class above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetAllUtilizadorWithoutExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSUtilizador()
            Get
                Me.RaiseExceptionIfNecessary
                ' A zero-length WSUtilizador array passes the cast and is returned as is. It is
                ' not turned into Nothing.
                Return CType(Me.results(0),WSUtilizador())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the WithExternalID UtilizadorGrupo list. Result is a
    ''' WSUtilizadorGrupo array, a separate type from WSUtilizador.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAllUtilizadorGrupoWithExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSUtilizadorGrupo()
            Get
                Me.RaiseExceptionIfNecessary
                ' A WSUtilizador array stored here would not pass this cast. The two element types
                ' are distinct.
                Return CType(Me.results(0),WSUtilizadorGrupo())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The WithoutExternalID UtilizadorGrupo counterpart, identical apart from its name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetAllUtilizadorGrupoWithoutExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSUtilizadorGrupo()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),WSUtilizadorGrupo())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for the WithExternalID Horario list. Four classes here return a
    ''' WSHorario array, this one, its twin and the two GetHorarioBy lookups, so a handler can reuse
    ''' its processing but not its event signature.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetAllHorarioWithExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSHorario()
            Get
                Me.RaiseExceptionIfNecessary
                ' Checked first, then cast. The order matters because the cast would otherwise run
                ' on a results array that may be Nothing after a failure.
                Return CType(Me.results(0),WSHorario())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The WithoutExternalID Horario counterpart of the class above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAllHorarioWithoutExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSHorario()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),WSHorario())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is an array, so a lookup by a single UtilizadorID can yield several WSHorario entries
    ''' or none.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetHorarioByUtilizadorIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' As in the other classes, index 0 carries the WSHorario array for this lookup.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSHorario()
            Get
                Me.RaiseExceptionIfNecessary
                ' When a lookup finds nothing, the result can be Nothing or an empty array
                ' depending on what was stored. A handler should treat both as no entries.
                Return CType(Me.results(0),WSHorario())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The same array shape as GetHorarioByUtilizadorID. Only the key used by the service call
    ''' differs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetHorarioByExternalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same single-element carrier as the UtilizadorID lookup.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSHorario()
            Get
                Me.RaiseExceptionIfNecessary
                ' The same WSHorario array cast as GetHorarioByUtilizadorID, so both lookups can
                ' feed one processing routine after unwrapping.
                Return CType(Me.results(0),WSHorario())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for GetDatabaseVersion, whose Result is a String.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetDatabaseVersionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The version comes back as an unparsed String. Any comparison with another version has to
        ''' be done by the caller.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' CType to String uses Visual Basic conversion, not a plain cast. A boxed number
                ' in results(0) would come back as its text, for example 5 as "5", instead of
                ' throwing. Nothing stays Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for GetCodeVersion. It has the same String result as GetDatabaseVersion
    ''' but is a separate event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetCodeVersionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Also an unparsed String, read the same way as GetDatabaseVersion's result.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing comes back as Nothing here as well, so comparing this with
                ' GetDatabaseVersion's result needs a null check on both sides.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for GetAllDocumentosNotExported. Result is a WSDocumento array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAllDocumentosNotExportedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As WSDocumento()
            Get
                Me.RaiseExceptionIfNecessary
                ' The element type must be WSDocumento. Any other array type throws
                ' InvalidCastException when Result is read.
                Return CType(Me.results(0),WSDocumento())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Handler signature for a completion event. The sender is passed untyped, and e carries the
    ''' outcome. Reading e.Result inside the handler throws if the call failed or was cancelled.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub ActualizarChaveUtilizadorCompletedEventHandler(ByVal sender As Object, ByVal e As ActualizarChaveUtilizadorCompletedEventArgs)
    
    ''' <summary>
    ''' The type of e fixes which Result the handler sees, here the AddGroupToUser ResultOfBoolean.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub AddGroupToUserCompletedEventHandler(ByVal sender As Object, ByVal e As AddGroupToUserCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for the AlterarFoto completion. Its e parameter carries the outcome and the
    ''' caller's UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub AlterarFotoCompletedEventHandler(ByVal sender As Object, ByVal e As AlterarFotoCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for ApagarHorario. DesapagarHorario has its own separate delegate below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub ApagarHorarioCompletedEventHandler(ByVal sender As Object, ByVal e As ApagarHorarioCompletedEventArgs)
    
    ''' <summary>
    ''' XmlSerializer writes this enum by member name, not by number. Renaming a member changes what
    ''' goes on the wire. Renumbering affects only integer casts in this process. An incoming name
    ''' not listed here makes deserialization throw.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408")>  _
    Public Enum ContaTipos
        
        ''' <summary>
        ''' Zero is the default of an unset ContaTipos field, so an uninitialised value serialises
        ''' as Seleccionar rather than being left out.
        ''' </summary>
        Seleccionar = 0
        
        ''' <summary>
        ''' Normal is written to XML as the text Normal, not as 1. The number only matters when code
        ''' converts ContaTipos to or from an integer.
        ''' </summary>
        Normal = 1
        
        ''' <summary>
        ''' Subsidiada, value 2.
        ''' </summary>
        Subsidiada = 2
        
        ''' <summary>
        ''' The underscores are part of the name and go on the wire exactly as written,
        ''' Artigos_de_apoio, with no conversion to spaces.
        ''' </summary>
        Artigos_de_apoio = 3
        
        ''' <summary>
        ''' Livros, value 4.
        ''' </summary>
        Livros = 4
        
        ''' <summary>
        ''' Sent in upper case as written. XmlSerializer matches enum names case-sensitively, so an
        ''' incoming sms in lower case is rejected.
        ''' </summary>
        SMS = 5
        
        ''' <summary>
        ''' AutoConsumo is the highest value, 6. An integer above 6 cast to ContaTipos is not a
        ''' named member, and XmlSerializer throws when asked to write it.
        ''' </summary>
        AutoConsumo = 6
    End Enum
    
    ''' <summary>
    ''' Handler type for DesapagarHorario, separate from the ApagarHorario delegate even though the
    ''' two events are related.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub DesapagarHorarioCompletedEventHandler(ByVal sender As Object, ByVal e As DesapagarHorarioCompletedEventArgs)
    
    ''' <summary>
    ''' Member names include accented letters (Terça, Sábado). They are sent exactly as spelled, so
    ''' both ends must agree on that spelling and encoding.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/")>  _
    Public Enum DiasSemana
        
        ''' <summary>
        ''' Numbering runs from Domingo = 0 to Sábado = 6, the same order as System.DayOfWeek. An
        ''' integer conversion between the two lines up day for day.
        ''' </summary>
        Domingo = 0
        
        ''' <summary>
        ''' Segunda is 1, matching DayOfWeek.Monday. For example, CType(DayOfWeek.Wednesday,
        ''' Integer) is 3, which casts to Quarta.
        ''' </summary>
        Segunda = 1
        
        ''' <summary>
        ''' Terça, value 2, lines up with DayOfWeek.Tuesday.
        ''' </summary>
        Terça = 2
        
        ''' <summary>
        ''' Quarta, value 3.
        ''' </summary>
        Quarta = 3
        
        ''' <summary>
        ''' Quinta, value 4.
        ''' </summary>
        Quinta = 4
        
        ''' <summary>
        ''' Sexta, value 5, lines up with DayOfWeek.Friday.
        ''' </summary>
        Sexta = 5
        
        ''' <summary>
        ''' Sábado, 6, is the top value. Adding 1 to step to the next day must wrap with Mod 7, or
        ''' the result 7 falls outside the enum.
        ''' </summary>
        Sábado = 6
    End Enum
    
    ''' <summary>
    ''' As with the other enums, the member names are the serialized values. A line type not in this
    ''' list cannot be read into a DocumentoLinhaTipos.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408")>  _
    Public Enum DocumentoLinhaTipos
        
        ''' <summary>
        ''' Normal is 0 and so is the default of an unset field.
        ''' </summary>
        Normal = 0
        
        ''' <summary>
        ''' Texto, value 1, sent by name.
        ''' </summary>
        Texto = 1
        
        ''' <summary>
        ''' Valor, value 2.
        ''' </summary>
        Valor = 2
        
        ''' <summary>
        ''' Contabilidade, value 3.
        ''' </summary>
        Contabilidade = 3
        
        ''' <summary>
        ''' Encomenda, value 4.
        ''' </summary>
        Encomenda = 4
        
        ''' <summary>
        ''' Entrada, value 5.
        ''' </summary>
        Entrada = 5
        
        ''' <summary>
        ''' DescontoFinanceiro is sent as one word, matching the member name exactly.
        ''' </summary>
        DescontoFinanceiro = 6
        
        ''' <summary>
        ''' Adiantamento, 7, is the highest member. Casting 8 to DocumentoLinhaTipos compiles and
        ''' runs, but XmlSerializer refuses to write the unnamed value and throws
        ''' InvalidOperationException.
        ''' </summary>
        Adiantamento = 7
    End Enum
    
    ''' <summary>
    ''' Handler type for DsGetAllAno. It is a different event from GetAllAno below, with its own
    ''' arguments class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub DsGetAllAnoCompletedEventHandler(ByVal sender As Object, ByVal e As DsGetAllAnoCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for DsGetAllCiclo, distinct from the GetAllCiclo delegates below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub DsGetAllCicloCompletedEventHandler(ByVal sender As Object, ByVal e As DsGetAllCicloCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for DsGetAllDisciplina.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub DsGetAllDisciplinaCompletedEventHandler(ByVal sender As Object, ByVal e As DsGetAllDisciplinaCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for DsGetAllEscalao.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub DsGetAllEscalaoCompletedEventHandler(ByVal sender As Object, ByVal e As DsGetAllEscalaoCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for DsGetAllHorario.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub DsGetAllHorarioCompletedEventHandler(ByVal sender As Object, ByVal e As DsGetAllHorarioCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for DsGetAllTurma.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub DsGetAllTurmaCompletedEventHandler(ByVal sender As Object, ByVal e As DsGetAllTurmaCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for DsGetAllUtilizador.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub DsGetAllUtilizadorCompletedEventHandler(ByVal sender As Object, ByVal e As DsGetAllUtilizadorCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for DsGetListaEscaloes. It has its own arguments class, separate from the
    ''' DsGetAllEscalao one.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub DsGetListaEscaloesCompletedEventHandler(ByVal sender As Object, ByVal e As DsGetListaEscaloesCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for DsGetMovimentos.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub DsGetMovimentosCompletedEventHandler(ByVal sender As Object, ByVal e As DsGetMovimentosCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for DsGetRefeicoes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub DsGetRefeicoesCompletedEventHandler(ByVal sender As Object, ByVal e As DsGetRefeicoesCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for the plain GetAllAno call, separate from the WithExternalID and
    ''' WithoutExternalID variants that follow.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllAnoCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllAnoCompletedEventArgs)
    
    ''' <summary>
    ''' Pairs with GetAllAnoWithExternalIDCompletedEventArgs above, so e.Result is typed as a WSAno
    ''' array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllAnoWithExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllAnoWithExternalIDCompletedEventArgs)
    
    ''' <summary>
    ''' Pairs with GetAllAnoWithoutExternalIDCompletedEventArgs. It has the same WSAno array Result,
    ''' but the delegate type is distinct.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllAnoWithoutExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllAnoWithoutExternalIDCompletedEventArgs)
    
    ''' <summary>
    ''' Handler type for the plain GetAllCiclo call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllCicloCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllCicloCompletedEventArgs)
    
    ''' <summary>
    ''' Pairs with GetAllCicloWithExternalIDCompletedEventArgs, so e.Result is a WSCiclo array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllCicloWithExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllCicloWithExternalIDCompletedEventArgs)
    
    ''' <summary>
    ''' Pairs with GetAllCicloWithoutExternalIDCompletedEventArgs. Reading e.Result throws if the
    ''' call failed or was cancelled.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408")>  _
    Public Delegate Sub GetAllCicloWithoutExternalIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetAllCicloWithoutExternalIDCompletedEventArgs)
    
End Namespace
