' Defines the XML-serializable data types sent to and from a web service, plus the completion
' arguments for its asynchronous calls. Several entities follow a three-level chain: an empty
' EntityWrapperOf class derived from WSBase, an UpdatableEntityOf class that adds ID and
' ExternalID, and a WS class that adds the entity's own data. WSRefeicao, WSMovimento and
' WSProdutoIO skip the middle level. The XmlInclude attributes on the base levels tell
' XmlSerializer which derived types to expect, so a value declared as a base type is written and
' read back as its concrete type. Every entity property only reads or writes a private backing
' field, with no checks. Each CompletedEventArgs class keeps the raw results array from a finished
' call, and its Result property rethrows any error or cancellation before it casts the first
' element.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Diagnostics

Namespace Sige3ws
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSRegimeEnsino))>  _
    Partial Public Class EntityWrapperOfRegimeEnsino
        Inherits WSBase
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSTurma))>  _
    Partial Public Class UpdatableEntityOfTurma
        Inherits EntityWrapperOfTurma
        
        ''' <summary>
        ''' Backing field for ID. As a Long it starts at 0 until something assigns it, so an object
        ''' built locally and never given an identifier is serialized with an ID element of 0.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' Stays Nothing until assigned. XmlSerializer leaves the element out for a Nothing string
        ''' when writing, and a missing element leaves the field Nothing when reading.
        ''' </summary>
        Private externalIDField As String
        
        '''<remarks/>
        Public Property ID() As Long
            Get
                ' XmlSerializer reads this public property, not the private field, so the element
                ' name on the wire comes from the property name ID.
                Return Me.idField
            End Get
            Set
                ' There is no range check, so zero or negative values are stored as given.
                ' Deserialization fills the field through this setter using the parsed element
                ' text.
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExternalID() As String
            Get
                ' An empty string is distinct from Nothing here and is written as an empty element
                ' instead of being omitted.
                Return Me.externalIDField
            End Get
            Set
                ' The string is stored untrimmed and unvalidated, and the getter returns it
                ' unchanged.
                Me.externalIDField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSTurma)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfTurma))>  _
    Partial Public Class EntityWrapperOfTurma
        Inherits WSBase
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSEscalao
        Inherits UpdatableEntityOfdbEscalao
        
        ''' <summary>
        ''' This is the only field WSEscalao adds. ID and ExternalID come from
        ''' UpdatableEntityOfdbEscalao, and XmlSerializer writes those base-class elements before
        ''' Nome.
        ''' </summary>
        Private nomeField As String
        
        '''<remarks/>
        Public Property Nome() As String
            Get
                ' Returns Nothing for an instance that was created with New and never assigned,
                ' because the field has no initializer.
                Return Me.nomeField
            End Get
            Set
                ' Deserialization also goes through this setter, so any logic added here would run
                ' for every incoming Nome element as well.
                Me.nomeField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSEscalao))>  _
    Partial Public Class UpdatableEntityOfdbEscalao
        Inherits EntityWrapperOfdbEscalao
        
        ''' <summary>
        ''' Same shape as the ID field in UpdatableEntityOfTurma. Each UpdatableEntityOf class
        ''' declares its own copy, so a change to this field has to be repeated in the others to
        ''' keep the entities consistent.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' Nothing links this field to ID, so an object can carry an ExternalID while ID is 0, or
        ''' the reverse.
        ''' </summary>
        Private externalIDField As String
        
        '''<remarks/>
        Public Property ID() As Long
            Get
                ' Plain read of the field. The value is 0 unless it was set locally or filled from
                ' an incoming ID element.
                Return Me.idField
            End Get
            Set
                ' Accepts any Long. An incoming element whose text does not parse as a Long makes
                ' the whole deserialization fail, and this setter is never reached.
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExternalID() As String
            Get
                ' Returns the same string reference that was stored.
                Return Me.externalIDField
            End Get
            Set
                ' Assigning Nothing here removes the ExternalID element from the next serialized
                ' output.
                Me.externalIDField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSEscalao)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfdbEscalao))>  _
    Partial Public Class EntityWrapperOfdbEscalao
        Inherits WSBase
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSUtilizador))>  _
    Partial Public Class WSSimpleUser
        Inherits UpdatableEntityOfUtilizador
        
        ''' <summary>
        ''' As an Integer it holds values up to 2,147,483,647. An incoming Processo element above
        ''' that makes XML deserialization fail instead of wrapping around.
        ''' </summary>
        Private processoField As Integer
        
        ''' <summary>
        ''' Starts as Nothing, so Nome is omitted from the output until it is assigned.
        ''' </summary>
        Private nomeField As String
        
        ''' <summary>
        ''' Array of groups held by reference. It may be Nothing, which is different from an empty
        ''' array: a Nothing array is omitted when written, while an empty one produces an empty
        ''' Grupos element.
        ''' </summary>
        Private gruposField() As WSUtilizadorGrupo
        
        '''<remarks/>
        Public Property Processo() As Integer
            Get
                ' Returns 0 for an object that never received a Processo value, because that is
                ' the Integer default.
                Return Me.processoField
            End Get
            Set
                ' Stored without any check on sign or range.
                Me.processoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Nome() As String
            Get
                ' Plain read of the stored name.
                Return Me.nomeField
            End Get
            Set
                ' Deserialization calls this setter once per incoming Nome element.
                Me.nomeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Grupos() As WSUtilizadorGrupo()
            Get
                ' Hands out the stored array itself rather than a copy, so changing an element
                ' through the result changes this object's groups too.
                Return Me.gruposField
            End Get
            Set
                ' Keeps the caller's array reference. Later changes the caller makes to that array
                ' are visible here.
                Me.gruposField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSUtilizadorGrupo
        Inherits UpdatableEntityOfUtilizadorGrupo
        
        ''' <summary>
        ''' Group name. Nothing until assigned, and omitted from the XML while it is Nothing.
        ''' </summary>
        Private nomeField As String
        
        ''' <summary>
        ''' Enum-typed field whose default is the enum's zero value. XmlSerializer writes the member
        ''' name, and an incoming name that matches no member of UtilizadorGrupoTipos makes
        ''' deserialization fail.
        ''' </summary>
        Private tipoField As UtilizadorGrupoTipos
        
        '''<remarks/>
        Public Property Nome() As String
            Get
                ' Returns the stored string unchanged.
                Return Me.nomeField
            End Get
            Set
                ' No validation is done, so the same name can be set on several groups.
                Me.nomeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Tipo() As UtilizadorGrupoTipos
            Get
                ' Returns the enum value as stored.
                Return Me.tipoField
            End Get
            Set
                ' Visual Basic allows an integer outside the defined members to be stored here by
                ' conversion. Serializing such a value fails, because it has no member name to
                ' write.
                Me.tipoField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSUtilizadorGrupo))>  _
    Partial Public Class UpdatableEntityOfUtilizadorGrupo
        Inherits EntityWrapperOfUtilizadorGrupo
        
        ''' <summary>
        ''' ID for the group entity. It defaults to 0, like the ID fields of the other
        ''' UpdatableEntityOf classes.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' External identifier for the group, independent of ID and Nothing until set.
        ''' </summary>
        Private externalIDField As String
        
        '''<remarks/>
        Public Property ID() As Long
            Get
                ' Read by XmlSerializer before the WSUtilizadorGrupo fields, because base-class
                ' members are written first.
                Return Me.idField
            End Get
            Set
                ' Stored as given, with no uniqueness or range check.
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExternalID() As String
            Get
                ' Plain read of the stored reference.
                Return Me.externalIDField
            End Get
            Set
                ' Accepts Nothing, which drops the element from the output.
                Me.externalIDField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSUtilizadorGrupo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfUtilizadorGrupo))>  _
    Partial Public Class EntityWrapperOfUtilizadorGrupo
        Inherits WSBase
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSUtilizador)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSSimpleUser))>  _
    Partial Public Class UpdatableEntityOfUtilizador
        Inherits EntityWrapperOfUtilizador
        
        ''' <summary>
        ''' ID shared by WSSimpleUser and whatever derives from this class. The XmlInclude list
        ''' names both WSUtilizador and WSSimpleUser so either can appear where this type is
        ''' declared.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' External identifier for users. It starts as Nothing and is not derived from ID.
        ''' </summary>
        Private externalIDField As String
        
        '''<remarks/>
        Public Property ID() As Long
            Get
                ' Returns 0 until the field is assigned.
                Return Me.idField
            End Get
            Set
                ' Stored without checks. Deserialization writes it from the ID element of
                ' whichever concrete type the XML names.
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExternalID() As String
            Get
                ' Returns the stored string, which may be Nothing.
                Return Me.externalIDField
            End Get
            Set
                ' Stored as given.
                Me.externalIDField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSUtilizador)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSSimpleUser)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfUtilizador))>  _
    Partial Public Class EntityWrapperOfUtilizador
        Inherits WSBase
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSRefeicao))>  _
    Partial Public Class EntityWrapperOfIRefeicao
        Inherits WSBase
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSRefeicao
        Inherits EntityWrapperOfIRefeicao
        
        ''' <summary>
        ''' Defaults to Date.MinValue until assigned. That value is serialized like any other date
        ''' instead of being left out.
        ''' </summary>
        Private dataField As Date
        
        ''' <summary>
        ''' This count and the ones below are independent fields. Nothing in the class computes one
        ''' from another, so Saldo is whatever the sender supplied.
        ''' </summary>
        Private consumidasField As Integer
        
        ''' <summary>
        ''' Integer count with no lower bound enforced, so a negative value passes through
        ''' unchanged.
        ''' </summary>
        Private marcadasField As Integer
        
        ''' <summary>
        ''' Kept separately from Marcadas, and the class does not add or subtract between them.
        ''' </summary>
        Private marcadasComMultaField As Integer
        
        ''' <summary>
        ''' Plain Integer, defaulting to 0 when the element is absent from incoming XML.
        ''' </summary>
        Private anuladasField As Integer
        
        ''' <summary>
        ''' Integer here, unlike the Decimal Saldo in WSMovimento, so fractional values cannot be
        ''' held.
        ''' </summary>
        Private saldoField As Integer
        
        ''' <summary>
        ''' Name text, Nothing until set and omitted from output while Nothing.
        ''' </summary>
        Private nomeRefeitorioField As String
        
        ''' <summary>
        ''' Name text, independent of NomeRefeitorio.
        ''' </summary>
        Private nomePeriodoField As String
        
        ''' <summary>
        ''' Name text. WSRefeicao has no ID or ExternalID because it derives from
        ''' EntityWrapperOfIRefeicao directly, so this and Data are the only descriptive members it
        ''' carries.
        ''' </summary>
        Private nomeField As String
        
        '''<remarks/>
        Public Property Data() As Date
            Get
                ' Returns Date.MinValue for an instance that never received a date.
                Return Me.dataField
            End Get
            Set
                ' Holds the full Date value, time part included, without normalizing it to
                ' midnight.
                Me.dataField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Consumidas() As Integer
            Get
                ' Plain read of the stored count.
                Return Me.consumidasField
            End Get
            Set
                ' Accepts any Integer, including values larger than Marcadas.
                Me.consumidasField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Marcadas() As Integer
            Get
                ' Returns the stored count.
                Return Me.marcadasField
            End Get
            Set
                ' Stored as given, with no check against the other counts.
                Me.marcadasField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MarcadasComMulta() As Integer
            Get
                ' Returns the stored count.
                Return Me.marcadasComMultaField
            End Get
            Set
                ' Stored without validation.
                Me.marcadasComMultaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Anuladas() As Integer
            Get
                ' Returns the stored count.
                Return Me.anuladasField
            End Get
            Set
                ' Stored without validation.
                Me.anuladasField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Saldo() As Integer
            Get
                ' Returns the value supplied by the sender, since the class never computes it.
                Return Me.saldoField
            End Get
            Set
                ' Overwrites any previous balance with no recalculation.
                Me.saldoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property NomeRefeitorio() As String
            Get
                ' Returns the stored text.
                Return Me.nomeRefeitorioField
            End Get
            Set
                ' Accepts any string, including Nothing.
                Me.nomeRefeitorioField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property NomePeriodo() As String
            Get
                ' Returns the stored text.
                Return Me.nomePeriodoField
            End Get
            Set
                ' Accepts any string, including Nothing.
                Me.nomePeriodoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Nome() As String
            Get
                ' Returns the stored text.
                Return Me.nomeField
            End Get
            Set
                ' Accepts any string, including Nothing.
                Me.nomeField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSMovimento))>  _
    Partial Public Class EntityWrapperOfPlanoCC
        Inherits WSBase
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSMovimento
        Inherits EntityWrapperOfPlanoCC
        
        ''' <summary>
        ''' Decimal keeps exact decimal digits, so an amount such as 0.1 round-trips through the XML
        ''' text without binary rounding.
        ''' </summary>
        Private valorField As Decimal
        
        ''' <summary>
        ''' Free text, Nothing until set.
        ''' </summary>
        Private descricaoField As String
        
        ''' <summary>
        ''' Stored separately from Valor. The class never adds Valor into it, so the sender decides
        ''' its value.
        ''' </summary>
        Private saldoField As Decimal
        
        '''<remarks/>
        Public Property Valor() As Decimal
            Get
                ' Returns the stored amount, which is 0 by default.
                Return Me.valorField
            End Get
            Set
                ' Negative amounts are accepted, because there is no sign check.
                Me.valorField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Descricao() As String
            Get
                ' Returns the stored text.
                Return Me.descricaoField
            End Get
            Set
                ' Stored as given.
                Me.descricaoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Saldo() As Decimal
            Get
                ' Returns the stored balance.
                Return Me.saldoField
            End Get
            Set
                ' Overwrites the balance directly, and Valor is not involved.
                Me.saldoField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSHorario)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfHorario))>  _
    Partial Public Class EntityWrapperOfHorario
        Inherits WSBase
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSHorario))>  _
    Partial Public Class UpdatableEntityOfHorario
        Inherits EntityWrapperOfHorario
        
        ''' <summary>
        ''' Schedule entry ID, 0 until set.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' External identifier for the schedule entry, Nothing until set.
        ''' </summary>
        Private externalIDField As String
        
        '''<remarks/>
        Public Property ID() As Long
            Get
                ' Written before the WSHorario fields in the serialized element.
                Return Me.idField
            End Get
            Set
                ' Stored without checks.
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExternalID() As String
            Get
                ' Returns the stored string.
                Return Me.externalIDField
            End Get
            Set
                ' Stored as given.
                Me.externalIDField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSHorario
        Inherits UpdatableEntityOfHorario
        
        ''' <summary>
        ''' Nested object serialized as a child element carrying its own ID and fields. When it is
        ''' Nothing the child element is left out.
        ''' </summary>
        Private disciplinaField As WSDisciplina
        
        ''' <summary>
        ''' Enum field defaulting to the zero value of DiasSemana. It is written by member name, and
        ''' the property exposing it is spelled DiaDaSemanda, which is the element name used on the
        ''' wire.
        ''' </summary>
        Private diaDaSemandaField As DiasSemana
        
        ''' <summary>
        ''' Holds a complete Date, so both the date and time portions are written to the XML, not
        ''' only the time.
        ''' </summary>
        Private horaInicioField As Date
        
        ''' <summary>
        ''' Separate from HoraInicio, and nothing ensures it comes after it.
        ''' </summary>
        Private horaFimField As Date
        
        ''' <summary>
        ''' Declared as WSUtilizador. The XmlInclude entries on UpdatableEntityOfUtilizador and
        ''' EntityWrapperOfUtilizador let that same type also appear where those base types are
        ''' declared.
        ''' </summary>
        Private utilizadorField As WSUtilizador
        
        ''' <summary>
        ''' Reference to a WSTurma. UpdatableEntityOfTurma and EntityWrapperOfTurma name WSTurma in
        ''' their XmlInclude attributes for the same reason.
        ''' </summary>
        Private turmaField As WSTurma
        
        ''' <summary>
        ''' False by default, and written as the element text false or true.
        ''' </summary>
        Private apagadoField As Boolean
        
        '''<remarks/>
        Public Property Disciplina() As WSDisciplina
            Get
                ' Returns the shared reference, so edits through it affect this entry's subject
                ' object.
                Return Me.disciplinaField
            End Get
            Set
                ' Accepts Nothing, which removes the Disciplina child from output.
                Me.disciplinaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DiaDaSemanda() As DiasSemana
            Get
                ' Returns the stored enum value.
                Return Me.diaDaSemandaField
            End Get
            Set
                ' Renaming this property would change the element name and break matching with XML
                ' that uses the current name.
                Me.diaDaSemandaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property HoraInicio() As Date
            Get
                ' Returns the stored Date.
                Return Me.horaInicioField
            End Get
            Set
                ' No check against HoraFim is made.
                Me.horaInicioField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property HoraFim() As Date
            Get
                ' Returns the stored Date.
                Return Me.horaFimField
            End Get
            Set
                ' Stored as given, even if it is earlier than HoraInicio.
                Me.horaFimField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Utilizador() As WSUtilizador
            Get
                ' Returns the stored reference, which may be Nothing.
                Return Me.utilizadorField
            End Get
            Set
                ' Stores the reference, not a copy.
                Me.utilizadorField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Turma() As WSTurma
            Get
                ' Returns the stored reference, which may be Nothing.
                Return Me.turmaField
            End Get
            Set
                ' Stores the reference, not a copy.
                Me.turmaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Apagado() As Boolean
            Get
                ' Returns the flag as stored.
                Return Me.apagadoField
            End Get
            Set
                ' Setting it only changes this field. Nothing in the class acts on it.
                Me.apagadoField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSDisciplina
        Inherits UpdatableEntityOfDisciplina
        
        ''' <summary>
        ''' Name, Nothing until assigned.
        ''' </summary>
        Private nomeField As String
        
        ''' <summary>
        ''' Short text kept independently of Nome, with no length limit applied.
        ''' </summary>
        Private siglaField As String
        
        ''' <summary>
        ''' Typed as Color. The value is kept as assigned and serialized according to Color's own
        ''' declaration.
        ''' </summary>
        Private colorBackField As Color
        
        ''' <summary>
        ''' Second Color value, independent of ColorBack.
        ''' </summary>
        Private colorTextField As Color
        
        '''<remarks/>
        Public Property Nome() As String
            Get
                ' Returns the stored text.
                Return Me.nomeField
            End Get
            Set
                ' Stored as given.
                Me.nomeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Sigla() As String
            Get
                ' Returns the stored text.
                Return Me.siglaField
            End Get
            Set
                ' Any length and any characters are accepted.
                Me.siglaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ColorBack() As Color
            Get
                ' Returns the stored Color.
                Return Me.colorBackField
            End Get
            Set
                ' Stored without checking that it differs from ColorText.
                Me.colorBackField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ColorText() As Color
            Get
                ' Returns the stored Color.
                Return Me.colorTextField
            End Get
            Set
                ' Stored as given.
                Me.colorTextField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSDisciplina))>  _
    Partial Public Class UpdatableEntityOfDisciplina
        Inherits EntityWrapperOfDisciplina
        
        ''' <summary>
        ''' ID for WSDisciplina instances, 0 until set.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' External identifier, Nothing until set.
        ''' </summary>
        Private externalIDField As String
        
        '''<remarks/>
        Public Property ID() As Long
            Get
                ' Written before Nome, Sigla and the colors, because it belongs to the base class.
                Return Me.idField
            End Get
            Set
                ' Stored without checks.
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExternalID() As String
            Get
                ' Returns the stored string.
                Return Me.externalIDField
            End Get
            Set
                ' Stored as given.
                Me.externalIDField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSDisciplina)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfDisciplina))>  _
    Partial Public Class EntityWrapperOfDisciplina
        Inherits WSBase
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSProdutoIO))>  _
    Partial Public Class EntityWrapperOfProdutoIO
        Inherits WSBase
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSProdutoIO
        Inherits EntityWrapperOfProdutoIO
        
        ''' <summary>
        ''' Double allows fractional quantities, but unlike PrecoUnitario it is binary floating
        ''' point, so a value such as 0.1 is held only approximately.
        ''' </summary>
        Private quantField As Double
        
        ''' <summary>
        ''' Enum field defaulting to the zero member of ProdutoIOTipo. It is written by member name.
        ''' </summary>
        Private tipoField As ProdutoIOTipo
        
        ''' <summary>
        ''' Free text, Nothing until set.
        ''' </summary>
        Private descricaoField As String
        
        ''' <summary>
        ''' Defaults to Date.MinValue, and the time part is kept as well.
        ''' </summary>
        Private dataField As Date
        
        ''' <summary>
        ''' Exact decimal price per unit. The class does not multiply it by Quant.
        ''' </summary>
        Private precoUnitarioField As Decimal
        
        '''<remarks/>
        Public Property Quant() As Double
            Get
                ' Returns the stored quantity, which can be negative since no check is made.
                Return Me.quantField
            End Get
            Set
                ' Stored as given. A value of NaN or infinity would also be stored.
                Me.quantField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Tipo() As ProdutoIOTipo
            Get
                ' Returns the stored enum value.
                Return Me.tipoField
            End Get
            Set
                ' Stored without validation.
                Me.tipoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Descricao() As String
            Get
                ' Returns the stored text.
                Return Me.descricaoField
            End Get
            Set
                ' Stored as given.
                Me.descricaoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Data() As Date
            Get
                ' Returns the stored Date.
                Return Me.dataField
            End Get
            Set
                ' Stored as given.
                Me.dataField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PrecoUnitario() As Decimal
            Get
                ' Returns the stored price.
                Return Me.precoUnitarioField
            End Get
            Set
                ' Negative prices are accepted.
                Me.precoUnitarioField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSProduto)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfProduto))>  _
    Partial Public Class EntityWrapperOfProduto
        Inherits WSBase
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSProduto))>  _
    Partial Public Class UpdatableEntityOfProduto
        Inherits EntityWrapperOfProduto
        
        ''' <summary>
        ''' Product ID, 0 until set. Unlike WSProdutoIO, WSProduto gets ID and ExternalID through
        ''' this class.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' External identifier, Nothing until set.
        ''' </summary>
        Private externalIDField As String
        
        '''<remarks/>
        Public Property ID() As Long
            Get
                ' Plain read.
                Return Me.idField
            End Get
            Set
                ' Stored without checks.
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExternalID() As String
            Get
                ' Returns the stored string.
                Return Me.externalIDField
            End Get
            Set
                ' Stored as given.
                Me.externalIDField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetImagemProdutoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Whole results array from the completed call, kept as received. The Result property reads
        ''' only its first element.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can create it. The exception, cancelled and
        ''' userState arguments go to AsyncCompletedEventArgs, which exposes them as Error,
        ''' Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Must run before the assignment below, because Visual Basic requires the base
            ' constructor call to come first. It stores the state that RaiseExceptionIfNecessary
            ' checks later.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference, not a copy.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Throws before results is touched: a TargetInvocationException wrapping Error if
                ' the call failed, or an InvalidOperationException if it was cancelled. Result
                ' therefore never returns data from a failed call.
                Me.RaiseExceptionIfNecessary
                ' Casts the first element to Byte(). A Nothing element yields Nothing, not an
                ' empty array. If results itself is Nothing or empty, this line throws.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class GetProdutoIOByProdutoDatasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array. Result reads only index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The same construction pattern as the class above, with only the Result type differing.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Sets up the Error, Cancelled and UserState values that Result consults.
            MyBase.New(exception, cancelled, userState)
            ' Stores the caller's array reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As WSProdutoIO()
            Get
                ' Rethrows a failure or cancellation before any cast is attempted.
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to an array of WSProdutoIO. A Nothing element yields Nothing, so
                ' callers must tell that apart from an empty array.
                Return CType(Me.results(0),WSProdutoIO())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ActualizarChaveUtilizadorCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array. Only element 0 is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Assembly-internal constructor that stores the outcome of the call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passes the error and cancellation state to the base class.
            MyBase.New(exception, cancelled, userState)
            ' Stores the reference as received.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' If the call failed or was cancelled, this throws, and the cast below never runs.
                Me.RaiseExceptionIfNecessary
                ' With Option Strict Off, CType of Nothing to Boolean gives False, so a missing
                ' result reads the same as a real False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SalvarAnoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array. Only element 0 is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Assembly-internal constructor that records the call outcome.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base state used by RaiseExceptionIfNecessary.
            MyBase.New(exception, cancelled, userState)
            ' Stores the reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultOfInt64
            Get
                ' Rethrows any error or cancellation first.
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to ResultOfInt64. A Nothing element passes through as Nothing,
                ' so its members should be checked for Nothing before use.
                Return CType(Me.results(0),ResultOfInt64)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SalvarDisciplinaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array. Only element 0 is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same shape as SalvarAnoCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Records the error and cancellation state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultOfInt64
            Get
                ' Throws on failure or cancellation.
                Me.RaiseExceptionIfNecessary
                ' Casts element 0 to ResultOfInt64. An element of another type makes the cast
                ' throw InvalidCastException.
                Return CType(Me.results(0),ResultOfInt64)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class AlterarFotoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array. Only element 0 is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Assembly-internal constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Records the error and cancellation state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultOfInt64
            Get
                ' Throws on failure or cancellation.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 as a ResultOfInt64, possibly Nothing.
                Return CType(Me.results(0),ResultOfInt64)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SalvarEscalaoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array. Only element 0 is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Assembly-internal constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Records the error and cancellation state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultOfInt64
            Get
                ' Throws on failure or cancellation.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 as a ResultOfInt64.
                Return CType(Me.results(0),ResultOfInt64)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SalvarHorarioCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array. Only element 0 is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Assembly-internal constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Records the error and cancellation state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultOfInt64
            Get
                ' Throws on failure or cancellation.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 as a ResultOfInt64.
                Return CType(Me.results(0),ResultOfInt64)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SalvarHorarioMultiUtilizadorCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array. Only element 0 is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Assembly-internal constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Records the error and cancellation state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultOfBoolean
            Get
                ' Throws on failure or cancellation.
                Me.RaiseExceptionIfNecessary
                ' This is the only args class here whose result is a ResultOfBoolean rather than a
                ' ResultOfInt64, so code handling these completions cannot treat the two alike.
                Return CType(Me.results(0),ResultOfBoolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SalvarTurmaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array. Only element 0 is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Assembly-internal constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Records the error and cancellation state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultOfInt64
            Get
                ' Throws on failure or cancellation.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 as a ResultOfInt64.
                Return CType(Me.results(0),ResultOfInt64)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SalvarProdutoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array. Only element 0 is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Assembly-internal constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Records the error and cancellation state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultOfInt64
            Get
                ' Throws on failure or cancellation.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 as a ResultOfInt64.
                Return CType(Me.results(0),ResultOfInt64)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SalvarUtilzadorCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array. Only element 0 is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Assembly-internal constructor. The class name is spelled
        ''' SalvarUtilzadorCompletedEventArgs, and code that handles this completion uses that exact
        ''' name.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Records the error and cancellation state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultOfInt64
            Get
                ' Throws on failure or cancellation.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 as a ResultOfInt64.
                Return CType(Me.results(0),ResultOfInt64)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class SalvarGrupoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw results array. Only element 0 is used.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Assembly-internal constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Records the error and cancellation state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As ResultOfInt64
            Get
                ' Throws on failure or cancellation, so reading Result inside a completion handler
                ' without first checking Error can raise an exception.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 as a ResultOfInt64.
                Return CType(Me.results(0),ResultOfInt64)
            End Get
        End Property
    End Class
    
End Namespace
