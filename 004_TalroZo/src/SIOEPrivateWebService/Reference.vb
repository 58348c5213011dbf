Option Strict On
Option Explicit On


Namespace SIOEPrivateWebService
    
    ''' <summary>
    ''' Base type for every request, carrying ClientKey and Version. The KnownType list lets the
    ''' serializer accept the derived request types where this base type is declared.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="SIOERequest")>  _
    <System.Runtime.Serialization.KnownTypeAttribute(GetType(TalroZo.SIOEPrivateWebService.ListPeriodosReferenciaFichaTrabalhadorRequest))>  _
    <System.Runtime.Serialization.KnownTypeAttribute(GetType(TalroZo.SIOEPrivateWebService.SearchFichaTrabalhadorRequest))>  _
    <System.Runtime.Serialization.KnownTypeAttribute(GetType(TalroZo.SIOEPrivateWebService.GetDetalheFichaTrabalhadorRequest))>  _
    <System.Runtime.Serialization.KnownTypeAttribute(GetType(TalroZo.SIOEPrivateWebService.SearchSaidaTrabalhadorRequest))>  _
    <System.Runtime.Serialization.KnownTypeAttribute(GetType(TalroZo.SIOEPrivateWebService.SubmitSaidaTrabalhadorRequest))>  _
    <System.Runtime.Serialization.KnownTypeAttribute(GetType(TalroZo.SIOEPrivateWebService.GetAtividadeSocialRequest))>  _
    <System.Runtime.Serialization.KnownTypeAttribute(GetType(TalroZo.SIOEPrivateWebService.SubmitAtividadeSocialRequest))>  _
    <System.Runtime.Serialization.KnownTypeAttribute(GetType(TalroZo.SIOEPrivateWebService.SubmitFichaTrabalhadorRequest))>  _
    Public Class SIOERequest
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        ''' <summary>
        ''' Holds unknown elements received, so they survive a round trip.
        ''' </summary>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Backing store for ClientKey, Nothing until a caller assigns it; the class holds no
        ''' default key of its own.
        ''' </summary>
        Private ClientKeyField As String
        
        ''' <summary>
        ''' Backing store for Version, passed to the serializer exactly as set, with no format check
        ''' in this class.
        ''' </summary>
        Private VersionField As String
        
        '''<summary>
        '''Gets or sets the extension data.
        '''</summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                ' Returns whatever the serializer stored while reading a message; a request built
                ' in code starts with Nothing here.
                Return Me.extensionDataField
            End Get
            Set
                ' Replacing this with Nothing discards any preserved unknown elements, so they are
                ' not written out on the next serialization.
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired makes deserialization fail when the element is missing. This is the element
        ''' masked by SIOECapturaMensagens.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property ClientKey() As String
            Get
                Return Me.ClientKeyField
            End Get
            Set
                ' No trimming or validation: an empty string is written as an empty element, while
                ' Nothing is written as a nil element because EmitDefaultValue is left at its
                ' default.
                Me.ClientKeyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No Order is set, so the serializer writes base members first and each type's own members
        ''' alphabetically: ClientKey, then Version, then the derived class's members.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property Version() As String
            Get
                Return Me.VersionField
            End Get
            Set
                ' Required only affects reading: a response or message lacking Version fails to
                ' deserialize, but sending with Version left as Nothing still produces a nil
                ' element.
                Me.VersionField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Request for reference periods of a worker record. Its elements go out as ClientKey, Version,
    ''' ApenasAbertos, CodigoSIOE in the sioe namespace, and because SIOERequest lists it as a known
    ''' type it can be passed where the base type is declared.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="ListPeriodosReferenciaFichaTrabalhadorRequest")>  _
    Public Class ListPeriodosReferenciaFichaTrabalhadorRequest
        Inherits TalroZo.SIOEPrivateWebService.SIOERequest
        
        ''' <summary>
        ''' Boolean is always serialized, including False.
        ''' </summary>
        Private ApenasAbertosField As Boolean
        
        ''' <summary>
        ''' Held as text, so any leading zeros in the code are kept exactly as the caller supplies
        ''' them.
        ''' </summary>
        Private CodigoSIOEField As String
        
        ''' <summary>
        ''' On reading, a missing ApenasAbertos element causes a failure instead of silently
        ''' becoming False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property ApenasAbertos() As Boolean
            Get
                Return Me.ApenasAbertosField
            End Get
            Set
                ' False and True are both sent, so the flag always travels with the request;
                ' leaving it unset sends False.
                Me.ApenasAbertosField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property CodigoSIOE() As String
            Get
                ' Same contract name as the CodigoSIOE in the other request types, but each class
                ' keeps its own separate field.
                Return Me.CodigoSIOEField
            End Get
            Set
                Me.CodigoSIOEField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Search request for a worker record at a reference point; serialized order is ClientKey,
    ''' Version, CodigoSIOE, DataReferencia, following the base-first, alphabetical rule.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="SearchFichaTrabalhadorRequest")>  _
    Public Class SearchFichaTrabalhadorRequest
        Inherits TalroZo.SIOEPrivateWebService.SIOERequest
        
        ''' <summary>
        ''' Sent unchanged; an empty string and Nothing produce different XML (empty versus nil
        ''' element).
        ''' </summary>
        Private CodigoSIOEField As String
        
        ''' <summary>
        ''' Sent as text. Its format is whatever the caller builds, and no date conversion happens
        ''' here.
        ''' </summary>
        Private DataReferenciaField As String
        
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property CodigoSIOE() As String
            Get
                Return Me.CodigoSIOEField
            End Get
            Set
                Me.CodigoSIOEField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Required on reading; when sending, Nothing still serializes as a nil element rather than
        ''' raising an error.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property DataReferencia() As String
            Get
                Return Me.DataReferenciaField
            End Get
            Set
                ' No parsing on assignment, so a malformed date string is only caught, if at all,
                ' by the receiving service.
                Me.DataReferenciaField = value
            End Set
        End Property
    End Class
    
End Namespace
