Option Strict Off
Option Explicit On


Namespace SIOEPrivateWebService
    
    ''' <summary>
    ''' Data contract for the XML element "TempoTrabalhoSuplementar" in namespace "sioe". Both
    ''' strings are fixed by this attribute, so renaming the VB class leaves the wire format
    ''' unchanged. Changing either string stops incoming elements from matching. DebuggerStepThrough
    ''' makes the debugger step over these accessors.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="TempoTrabalhoSuplementar")>  _
    Public Class TempoTrabalhoSuplementar
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        ''' <summary>
        ''' Holds incoming elements that match no member here, so an object that was received and
        ''' then re-serialized still carries them. A newly constructed instance has Nothing here and
        ''' writes nothing extra.
        ''' </summary>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Like the other String members here, Cargo has IsRequired False, so a missing element on
        ''' read leaves the field Nothing. The serializer fills the object without running a
        ''' constructor, so a field initializer would not supply a default either.
        ''' </summary>
        Private CargoField As String
        
        ''' <summary>
        ''' Cargo and Carreira share "Car". At the fourth character "g" sorts before "r", which is
        ''' why Cargo leads and Carreira follows. "Cat" then puts Categoria after both.
        ''' </summary>
        Private CarreiraField As String
        
        Private CategoriaField As String
        
        Private ModalidadePrestacaoField As String
        
        ''' <summary>
        ''' Long accepts counts up to 9,223,372,036,854,775,807. An incoming value outside that
        ''' range, or one with a fraction such as 1.5, fails the read instead of being rounded.
        ''' </summary>
        Private HorasHomensField As System.Nullable(Of Long)
        
        ''' <summary>
        ''' Order 5 against HorasHomens' Order 4 fixes the pair's sequence. With values 10 and 12,
        ''' the record ends with HorasHomens 10 and then HorasMulheres 12; swapping the two Order
        ''' numbers would swap the elements.
        ''' </summary>
        Private HorasMulheresField As System.Nullable(Of Long)
        
        ''' <summary>
        ''' The serializer calls this getter when writing and the setter after reading. Assigning
        ''' Nothing before a send therefore drops every element the object carried over from an
        ''' earlier read.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Members without an Order are written first, sorted by ordinal name, and members with an
        ''' Order follow in ascending Order. The wire sequence is Cargo, Carreira, Categoria,
        ''' ModalidadePrestacao, HorasHomens, HorasMulheres. Renaming one of the first four can move
        ''' its position among them.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Cargo() As String
            Get
                Return Me.CargoField
            End Get
            Set
                ' Setters in this file store whatever they receive, Nothing included, with no
                ' trimming or checks, so any length or format rule has to be enforced before
                ' assignment.
                Me.CargoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Carreira() As String
            Get
                Return Me.CarreiraField
            End Get
            Set
                Me.CarreiraField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Categoria() As String
            Get
                Return Me.CategoriaField
            End Get
            Set
                Me.CategoriaField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ModalidadePrestacao() As String
            Get
                Return Me.ModalidadePrestacaoField
            End Get
            Set
                Me.ModalidadePrestacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No Name is given, so the element name is the property name, and renaming the property
        ''' renames the element. EmitDefaultValue is left at True, so Nothing is still written, as a
        ''' nil element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public Property HorasHomens() As System.Nullable(Of Long)
            Get
                ' The getter hands back the Nullable itself. Reading .Value when it holds Nothing
                ' throws InvalidOperationException, so test HasValue or use GetValueOrDefault
                ' first.
                Return Me.HorasHomensField
            End Get
            Set
                ' A plain Long such as 40 widens to Nullable(Of Long) on assignment. Assigning
                ' Nothing clears the value, and HasValue turns False.
                Me.HorasHomensField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public Property HorasMulheres() As System.Nullable(Of Long)
            Get
                Return Me.HorasMulheresField
            End Get
            Set
                Me.HorasMulheresField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as PensaoSocial and BeneficioSocial. Each is a separate contract with its own XML
    ''' name, so one cannot be read in place of another.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="SuplementoRemuneratorio")>  _
    Public Class SuplementoRemuneratorio
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        ''' <summary>
        ''' Each instance keeps its own extension store. The field is private, and only the
        ''' ExtensionData property reads or replaces it.
        ''' </summary>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Nothing here links Tipo to Valor, so either can be set without the other. An unset Tipo
        ''' goes out as a nil element, while an unset Valor goes out as 0.
        ''' </summary>
        Private TipoField As String
        
        ''' <summary>
        ''' Decimal holds amounts exactly in base 10, so 0.10 plus 0.20 gives 0.30 with no binary
        ''' rounding. It travels as xs:decimal.
        ''' </summary>
        Private ValorField As Decimal
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Tipo and Valor have no Order, so they are written by name, which puts Tipo before Valor.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Tipo() As String
            Get
                Return Me.TipoField
            End Get
            Set
                Me.TipoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Valor is a plain Decimal. An unset value goes out as 0, and a reader cannot tell it
        ''' apart from a real zero. The Valor members of SubsidioDoenca, Pensao and OutraPrestacao
        ''' are nullable, so they can send nil instead.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Valor() As Decimal
            Get
                ' With IsRequired False, a Valor element missing on read leaves the field at 0,
                ' which looks the same as a Valor that was sent as 0.
                Return Me.ValorField
            End Get
            Set
                Me.ValorField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The member rules match SuplementoRemuneratorio: Tipo comes before Valor by name, and both
    ''' are written even when unset. A member added without an Order, named for example Data, would
    ''' sort ahead of Tipo and become the first element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="PensaoSocial")>  _
    Public Class PensaoSocial
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private TipoField As String
        
        ''' <summary>
        ''' A new PensaoSocial reports Valor as 0 until it is assigned, and that 0 is serialized
        ''' like any other amount.
        ''' </summary>
        Private ValorField As Decimal
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Tipo keeps EmitDefaultValue True, so Nothing becomes a nil Tipo element rather than a
        ''' missing one, and receivers find the element either way.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Tipo() As String
            Get
                Return Me.TipoField
            End Get
            Set
                Me.TipoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Valor() As Decimal
            Get
                Return Me.ValorField
            End Get
            Set
                Me.ValorField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Copying values between BeneficioSocial, PensaoSocial and SuplementoRemuneratorio takes an
    ''' explicit member-by-member assignment, since these unrelated classes have no conversion
    ''' between them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="BeneficioSocial")>  _
    Public Class BeneficioSocial
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private TipoField As String
        
        ''' <summary>
        ''' Valor starts at Decimal's default of 0, so a BeneficioSocial built and sent without
        ''' setting Valor reports an amount of 0.
        ''' </summary>
        Private ValorField As Decimal
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Tipo() As String
            Get
                Return Me.TipoField
            End Get
            Set
                Me.TipoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Valor() As Decimal
            Get
                Return Me.ValorField
            End Get
            Set
                Me.ValorField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Unlike the Tipo/Valor contracts above, this one keys on CodigoOrigem and allows no amount at
    ''' all.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="SubsidioDoenca")>  _
    Public Class SubsidioDoenca
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' CodigoOrigem is written before Valor because "C" sorts before "V". A Nothing value is
        ''' still sent, as a nil element, since EmitDefaultValue is left True.
        ''' </summary>
        Private CodigoOrigemField As String
        
        ''' <summary>
        ''' Code reading this value should check HasValue. GetValueOrDefault returns 0 for Nothing,
        ''' which erases the difference between no amount and zero that the nullable type keeps.
        ''' </summary>
        Private ValorField As System.Nullable(Of Decimal)
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CodigoOrigem() As String
            Get
                Return Me.CodigoOrigemField
            End Get
            Set
                Me.CodigoOrigemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing is written as a nil element. If the element is missing on read, Valor stays
        ''' Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Valor() As System.Nullable(Of Decimal)
            Get
                ' VB nullable arithmetic carries Nothing through, so Valor + 5 yields Nothing when
                ' Valor is Nothing. Totals over several records need a default substituted first.
                Return Me.ValorField
            End Get
            Set
                Me.ValorField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Pensao shares its name stem with PensaoSocial but not its shape. This one carries
    ''' CodigoOrigem and an optional Decimal, the other Tipo and a plain Decimal, so one cannot
    ''' stand in for the other.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="Pensao")>  _
    Public Class Pensao
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private CodigoOrigemField As String
        
        Private ValorField As System.Nullable(Of Decimal)
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CodigoOrigem() As String
            Get
                Return Me.CodigoOrigemField
            End Get
            Set
                Me.CodigoOrigemField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Valor() As System.Nullable(Of Decimal)
            Get
                Return Me.ValorField
            End Get
            Set
                Me.ValorField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' OutraPrestacao repeats the CodigoOrigem and nullable Valor layout of SubsidioDoenca and
    ''' Pensao. The same element order, CodigoOrigem then Valor, and the same nil handling apply.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="OutraPrestacao")>  _
    Public Class OutraPrestacao
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private CodigoOrigemField As String
        
        Private ValorField As System.Nullable(Of Decimal)
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CodigoOrigem() As String
            Get
                Return Me.CodigoOrigemField
            End Get
            Set
                Me.CodigoOrigemField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Valor() As System.Nullable(Of Decimal)
            Get
                Return Me.ValorField
            End Get
            Set
                Me.ValorField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The wire order is TipoDecisao, which has no Order and so comes first, then NrProcessos.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="DecisaoProcessoDisciplinar")>  _
    Public Class DecisaoProcessoDisciplinar
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' TipoDecisao keeps EmitDefaultValue True, so Nothing goes out as a nil TipoDecisao
        ''' element rather than being left out.
        ''' </summary>
        Private TipoDecisaoField As String
        
        ''' <summary>
        ''' NrProcessos is a count held as Decimal, so a fractional value such as 2.5 is accepted by
        ''' the setter and sent unchanged.
        ''' </summary>
        Private NrProcessosField As System.Nullable(Of Decimal)
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TipoDecisao() As String
            Get
                Return Me.TipoDecisaoField
            End Get
            Set
                Me.TipoDecisaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A nullable member with EmitDefaultValue left at True is written as nil when Nothing,
        ''' rather than omitted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public Property NrProcessos() As System.Nullable(Of Decimal)
            Get
                Return Me.NrProcessosField
            End Get
            Set
                Me.NrProcessosField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Worker record. Every member after Nome is omitted from the XML when it holds Nothing, so a
    ''' reader sees the element as absent rather than empty.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="DadosTrabalhador")>  _
    Public Class DadosTrabalhador
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' The setter accepts any Integer, negatives included. An incoming value beyond Integer's
        ''' range makes the read throw rather than wrap around.
        ''' </summary>
        Private NIFField As Integer
        
        ''' <summary>
        ''' Nome, like NIF, is IsRequired. An incoming record that lacks either element fails as a
        ''' whole rather than yielding a partly filled object.
        ''' </summary>
        Private NomeField As String
        
        Private SexoField As String
        
        Private NacionalidadeField As String
        
        ''' <summary>
        ''' Because DataNascimento is a String, it accepts any text. A malformed or differently
        ''' formatted date passes through the serializer with no check.
        ''' </summary>
        Private DataNascimentoField As String
        
        Private TipoDocumentoIdentificacaoField As String
        
        ''' <summary>
        ''' TipoDocumentoIdentificacao and NumeroDocumentoIdentificacao are independent. Each can be
        ''' set or left Nothing on its own, and the one left Nothing simply has no element.
        ''' </summary>
        Private NumeroDocumentoIdentificacaoField As String
        
        ''' <summary>
        ''' Besides the Utc and Unspecified cases, a Local DateTime is written with this machine's
        ''' offset, for example +01:00. The same moment sent from machines in different zones
        ''' therefore carries different suffixes.
        ''' </summary>
        Private DataEntradaField As System.Nullable(Of Date)
        
        Private MotivoEntradaField As String
        
        ''' <summary>
        ''' The getter returns the stored reference, not a copy, so changing a DadosMorada obtained
        ''' from Morada changes this record as well.
        ''' </summary>
        Private MoradaField As DadosMorada
        
        Private HabilitacoesLiterariasField As HabilitacoesLiterarias
        
        Private ProtecaoSocialField As ProtecaoSocial
        
        ''' <summary>
        ''' Seniority is held by reference like Morada, so assigning the same Seniority object to
        ''' two records makes them share it.
        ''' </summary>
        Private SeniorityField As Seniority
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                ' This ExtensionData holds unknown elements found only at the DadosTrabalhador
                ' level. Unknown elements inside Morada or the other nested members land in those
                ' objects' own ExtensionData.
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired makes deserialization throw SerializationException if NIF is missing. Integer
        ''' cannot be Nothing, so an object whose NIF was never set is sent with 0. The largest
        ''' value Integer can hold is 2,147,483,647.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property NIF() As Integer
            Get
                Return Me.NIFField
            End Get
            Set
                ' Under Option Strict Off, assigning a String such as "123" compiles and converts
                ' at run time. A non-numeric string throws InvalidCastException during the
                ' assignment.
                Me.NIFField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Required on read. On write, a Nothing Nome is still emitted as a nil element because
        ''' EmitDefaultValue stays True. The element is therefore present but carries no value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Public Property Nome() As String
            Get
                Return Me.NomeField
            End Get
            Set
                Me.NomeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' With EmitDefaultValue False, a Nothing value omits the element. Sexo has no Order, so
        ''' the wire starts NIF, Nome, Sexo, then Nacionalidade (3) through Seniority (12). NIF
        ''' sorts before Nome because the ordinal comparison puts "I" ahead of "o".
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property Sexo() As String
            Get
                Return Me.SexoField
            End Get
            Set
                Me.SexoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Orders 3 to 12 run without gaps here, but only their relative size matters. Giving
        ''' Nacionalidade Order 20 would move it from fourth place to last.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Property Nacionalidade() As String
            Get
                Return Me.NacionalidadeField
            End Get
            Set
                Me.NacionalidadeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataNascimento is a String, so it is sent exactly as set, with no date formatting.
        ''' DataEntrada, by contrast, is written as xs:dateTime.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public Property DataNascimento() As String
            Get
                Return Me.DataNascimentoField
            End Get
            Set
                Me.DataNascimentoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public Property TipoDocumentoIdentificacao() As String
            Get
                Return Me.TipoDocumentoIdentificacaoField
            End Get
            Set
                Me.TipoDocumentoIdentificacaoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public Property NumeroDocumentoIdentificacao() As String
            Get
                Return Me.NumeroDocumentoIdentificacaoField
            End Get
            Set
                Me.NumeroDocumentoIdentificacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Only Nothing omits this element. A value is written as xs:dateTime, and the zone suffix
        ''' follows the DateTime's Kind: Utc adds "Z", while Unspecified adds no suffix.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public Property DataEntrada() As System.Nullable(Of Date)
            Get
                Return Me.DataEntradaField
            End Get
            Set
                ' Nothing compares DataEntrada with DataNascimento. Because one is a Date and the
                ' other a String, any such comparison first needs the caller to parse
                ' DataNascimento.
                Me.DataEntradaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' MotivoEntrada, at Order 8, follows DataEntrada at Order 7. Nothing here requires it to
        ''' be set when DataEntrada is.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public Property MotivoEntrada() As String
            Get
                Return Me.MotivoEntradaField
            End Get
            Set
                Me.MotivoEntradaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing omits the whole element. A non-Nothing DadosMorada whose members are all Nothing
        ''' still writes an empty Morada element, because each of its members is also omitted when
        ''' Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=9)>  _
        Public Property Morada() As DadosMorada
            Get
                Return Me.MoradaField
            End Get
            Set
                Me.MoradaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 10 puts HabilitacoesLiterarias after Morada. Nothing omits it, and an instance
        ''' with no members set writes an empty element, for the same reason given for Morada.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=10)>  _
        Public Property HabilitacoesLiterarias() As HabilitacoesLiterarias
            Get
                Return Me.HabilitacoesLiterariasField
            End Get
            Set
                Me.HabilitacoesLiterariasField = value
            End Set
        End Property
        
        ''' <summary>
        ''' At Order 11, the getter returns the stored ProtecaoSocial instance, so its members can
        ''' be edited in place through this record.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=11)>  _
        Public Property ProtecaoSocial() As ProtecaoSocial
            Get
                Return Me.ProtecaoSocialField
            End Get
            Set
                Me.ProtecaoSocialField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 12 makes this the last element of the record.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=12)>  _
        Public Property Seniority() As Seniority
            Get
                Return Me.SeniorityField
            End Get
            Set
                Me.SeniorityField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Only Nothing omits a member here. The wire order is CodigoSIOE, MotivoAlteracao,
    ''' SituacaoEntidadeOrigem (no Order, sorted by name), then CategoriaProfissionalOrigem (3) and
    ''' AntiguidadeCarreiraOrigem (4).
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="EntidadeOrigem")>  _
    Public Class EntidadeOrigem
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private CodigoSIOEField As String
        
        Private MotivoAlteracaoField As String
        
        ''' <summary>
        ''' This nested object is held by reference. Once it is non-Nothing, a
        ''' SituacaoEntidadeOrigem element is written whatever its contents are.
        ''' </summary>
        Private SituacaoEntidadeOrigemField As SituacaoEntidadeOrigem
        
        Private CategoriaProfissionalOrigemField As CategoriaProfissionalOrigem
        
        Private AntiguidadeCarreiraOrigemField As AntiguidadeCarreiraOrigem
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property CodigoSIOE() As String
            Get
                Return Me.CodigoSIOEField
            End Get
            Set
                Me.CodigoSIOEField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property MotivoAlteracao() As String
            Get
                Return Me.MotivoAlteracaoField
            End Get
            Set
                Me.MotivoAlteracaoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property SituacaoEntidadeOrigem() As SituacaoEntidadeOrigem
            Get
                Return Me.SituacaoEntidadeOrigemField
            End Get
            Set
                Me.SituacaoEntidadeOrigemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order starts at 3 here, and 0 to 2 are unused. That gap changes nothing, since ordered
        ''' members are only compared with each other.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Property CategoriaProfissionalOrigem() As CategoriaProfissionalOrigem
            Get
                Return Me.CategoriaProfissionalOrigemField
            End Get
            Set
                Me.CategoriaProfissionalOrigemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written last even though its name sorts first alphabetically, because ordered members
        ''' always follow unordered ones.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public Property AntiguidadeCarreiraOrigem() As AntiguidadeCarreiraOrigem
            Get
                Return Me.AntiguidadeCarreiraOrigemField
            End Get
            Set
                Me.AntiguidadeCarreiraOrigemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' CodigoSIOE and DataEntrada have no Order and come first, CodigoSIOE before DataEntrada by
    ''' name. The rest follow by Order from 2 to 10. Order values need only ascend; gaps and the
    ''' missing 1 do not matter.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="ExercicioFuncoes")>  _
    Public Class ExercicioFuncoes
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private CodigoSIOEField As String
        
        ''' <summary>
        ''' This DataEntrada is a separate Nullable(Of Date) from DadosTrabalhador.DataEntrada.
        ''' Nothing links the two, so updating one leaves the other as it was.
        ''' </summary>
        Private DataEntradaField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' Nothing omits CodigoSIOEAnterior, so a record with no previous code carries no element
        ''' at all rather than an empty one.
        ''' </summary>
        Private CodigoSIOEAnteriorField As String
        
        Private MotivoEntradaField As String
        
        Private DataMudancaSituacaoField As System.Nullable(Of Date)
        
        Private TipoMudancaSituacaoField As String
        
        Private TipoContratoField As String
        
        ''' <summary>
        ''' Nothing orders DataInicioContrato against DataEntrada or DataMudancaSituacao. Any dates,
        ''' in any sequence, are stored and sent.
        ''' </summary>
        Private DataInicioContratoField As System.Nullable(Of Date)
        
        Private CodigoSIOEUnidadeLocalField As String
        
        Private SituacaoProfissionalExercicioFuncoesField As SituacaoProfissionalExercicioFuncoes
        
        Private CategoriaProfissionalExercicioFuncoesField As CategoriaProfissionalExercicioFuncoes
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' CodigoSIOE precedes DataEntrada because "C" sorts before "D". Giving either one an Order
        ''' would move it into the ordered group, after the remaining unordered member.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property CodigoSIOE() As String
            Get
                Return Me.CodigoSIOEField
            End Get
            Set
                Me.CodigoSIOEField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property DataEntrada() As System.Nullable(Of Date)
            Get
                Return Me.DataEntradaField
            End Get
            Set
                Me.DataEntradaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Placed after DataEntrada by its Order, even though by name it would sort straight after
        ''' CodigoSIOE.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Property CodigoSIOEAnterior() As String
            Get
                Return Me.CodigoSIOEAnteriorField
            End Get
            Set
                Me.CodigoSIOEAnteriorField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Property MotivoEntrada() As String
            Get
                Return Me.MotivoEntradaField
            End Get
            Set
                Me.MotivoEntradaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataMudancaSituacao and TipoMudancaSituacao are independent. Setting a date with no
        ''' type, or a type with no date, writes only the member that holds a value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public Property DataMudancaSituacao() As System.Nullable(Of Date)
            Get
                Return Me.DataMudancaSituacaoField
            End Get
            Set
                Me.DataMudancaSituacaoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public Property TipoMudancaSituacao() As String
            Get
                Return Me.TipoMudancaSituacaoField
            End Get
            Set
                Me.TipoMudancaSituacaoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public Property TipoContrato() As String
            Get
                Return Me.TipoContratoField
            End Get
            Set
                Me.TipoContratoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public Property DataInicioContrato() As System.Nullable(Of Date)
            Get
                Return Me.DataInicioContratoField
            End Get
            Set
                Me.DataInicioContratoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 8 places CodigoSIOEUnidadeLocal after the contract members and before the two
        ''' nested objects at Orders 9 and 10.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public Property CodigoSIOEUnidadeLocal() As String
            Get
                Return Me.CodigoSIOEUnidadeLocalField
            End Get
            Set
                Me.CodigoSIOEUnidadeLocalField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Like the other nested members, SituacaoProfissionalExercicioFuncoes is omitted when
        ''' Nothing. Once it is set, it is written as an element whatever its contents.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=9)>  _
        Public Property SituacaoProfissionalExercicioFuncoes() As SituacaoProfissionalExercicioFuncoes
            Get
                Return Me.SituacaoProfissionalExercicioFuncoesField
            End Get
            Set
                Me.SituacaoProfissionalExercicioFuncoesField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=10)>  _
        Public Property CategoriaProfissionalExercicioFuncoes() As CategoriaProfissionalExercicioFuncoes
            Get
                Return Me.CategoriaProfissionalExercicioFuncoesField
            End Get
            Set
                Me.CategoriaProfissionalExercicioFuncoesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' No member has an Order, so all three are written by ordinal name:
    ''' PosicionamentoRemuneratorio, RegimeDuracaoTrabalho, RemuneracaoMesReferencia ("Reg" sorts
    ''' before "Rem"). A new member without an Order lands wherever its name sorts, possibly between
    ''' existing ones.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="Remuneracoes")>  _
    Public Class Remuneracoes
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' All three nested objects are held by reference and start as Nothing. A new Remuneracoes
        ''' therefore serializes as an empty element until one of them is assigned.
        ''' </summary>
        Private PosicionamentoRemuneratorioField As PosicionamentoRemuneratorio
        
        Private RegimeDuracaoTrabalhoField As RegimeDuracaoTrabalho
        
        Private RemuneracaoMesReferenciaField As RemuneracaoMesReferencia
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property PosicionamentoRemuneratorio() As PosicionamentoRemuneratorio
            Get
                Return Me.PosicionamentoRemuneratorioField
            End Get
            Set
                Me.PosicionamentoRemuneratorioField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property RegimeDuracaoTrabalho() As RegimeDuracaoTrabalho
            Get
                Return Me.RegimeDuracaoTrabalhoField
            End Get
            Set
                Me.RegimeDuracaoTrabalhoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property RemuneracaoMesReferencia() As RemuneracaoMesReferencia
            Get
                Return Me.RemuneracaoMesReferenciaField
            End Get
            Set
                Me.RemuneracaoMesReferenciaField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' DadosTrabalhador.Morada points at one of these. Every member uses EmitDefaultValue False, so
    ''' an instance with only Distrito set writes a Morada element with a single Distrito child.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="DadosMorada")>  _
    Public Class DadosMorada
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private DistritoField As String
        
        Private MunicipioField As String
        
        Private FreguesiaField As String
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Distrito comes before Municipio because "D" sorts before "M". Neither has an Order, so
        ''' renaming one could swap them on the wire.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property Distrito() As String
            Get
                Return Me.DistritoField
            End Get
            Set
                Me.DistritoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property Municipio() As String
            Get
                Return Me.MunicipioField
            End Get
            Set
                Me.MunicipioField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2 puts Freguesia after Distrito and Municipio, even though by name it would come
        ''' before Municipio.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Property Freguesia() As String
            Get
                Return Me.FreguesiaField
            End Get
            Set
                Me.FreguesiaField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' GrauHabilitacao and GrupoAreaTematica share "Gr". At the third letter "a" sorts before "u",
    ''' so GrauHabilitacao is written first.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="HabilitacoesLiterarias")>  _
    Public Class HabilitacoesLiterarias
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private GrauHabilitacaoField As String
        
        Private GrupoAreaTematicaField As String
        
        ''' <summary>
        ''' DataObtencao is a Date, not a String like DadosTrabalhador.DataNascimento. It goes out
        ''' in xs:dateTime form, with the Kind-based suffix that applies to DataEntrada.
        ''' </summary>
        Private DataObtencaoField As System.Nullable(Of Date)
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property GrauHabilitacao() As String
            Get
                Return Me.GrauHabilitacaoField
            End Get
            Set
                Me.GrauHabilitacaoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property GrupoAreaTematica() As String
            Get
                Return Me.GrupoAreaTematicaField
            End Get
            Set
                Me.GrupoAreaTematicaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2 puts DataObtencao after both unordered members, so it is written last.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Property DataObtencao() As System.Nullable(Of Date)
            Get
                Return Me.DataObtencaoField
            End Get
            Set
                Me.DataObtencaoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' ProtecaoSocial is nested in DadosTrabalhador at Order 11. Its two String members and two
    ''' Nullable members all omit their elements when Nothing, so an unset instance writes an empty
    ''' ProtecaoSocial element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="sioe", Name:="ProtecaoSocial")>  _
    Public Class ProtecaoSocial
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private RegimeAplicadoField As String
        
        Private NumeroIdentificacaoField As String
        
        ''' <summary>
        ''' Besides True and False, this field can be Nothing. In VB, an If on a Nothing Boolean?
        ''' takes the False branch and hides the unknown case, so test HasValue first.
        ''' </summary>
        Private DeficienciaDoencaCronicaField As System.Nullable(Of Boolean)
        
        ''' <summary>
        ''' With Option Strict Off, assigning a Double compiles and silently narrows to Single, so
        ''' 33.3333333333 keeps only about 33.33333.
        ''' </summary>
        Private GrauIncapacidadeField As System.Nullable(Of Single)
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false)>  _
        Public Property RegimeAplicado() As String
            Get
                Return Me.RegimeAplicadoField
            End Get
            Set
                Me.RegimeAplicadoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' RegimeAplicado has no Order, so it is written before this Order 1 member. The wire order
        ''' is RegimeAplicado, NumeroIdentificacao, DeficienciaDoencaCronica, GrauIncapacidade.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public Property NumeroIdentificacao() As String
            Get
                Return Me.NumeroIdentificacaoField
            End Get
            Set
                Me.NumeroIdentificacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' For a Nullable member, EmitDefaultValue compares against Nothing, not against False.
        ''' Only Nothing omits the element, and False is written as "false".
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public Property DeficienciaDoencaCronica() As System.Nullable(Of Boolean)
            Get
                Return Me.DeficienciaDoencaCronicaField
            End Get
            Set
                Me.DeficienciaDoencaCronicaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as xs:float, which holds about seven significant digits. Only Nothing omits the
        ''' element; a value of 0 is still written as 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public Property GrauIncapacidade() As System.Nullable(Of Single)
            Get
                ' Single cannot hold 0.1 exactly, so comparing GrauIncapacidade with = can fail
                ' for values that look equal in decimal. Compare with a tolerance instead.
                Return Me.GrauIncapacidadeField
            End Get
            Set
                Me.GrauIncapacidadeField = value
            End Set
        End Property
    End Class
End Namespace
