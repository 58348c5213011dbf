' Data types of the SIGE3 web service's XML messages, in the tempuri.org namespace; XmlSerializer
' maps them to and from elements through their public read-write properties. Each class keeps its
' values in private fields, and each property reads or writes its field directly, with no check or
' conversion. The escalão type is built up by inheritance: WSEscalao adds Nome to
' UpdatableEntityOfdbEscalao's ID and ExternalID, which derives from EntityWrapperOfdbEscalao and
' so from WSBase. The XmlInclude attributes on the base classes name their derived types, so the
' serializer can write and read a WSEscalao or WSMovimento where a base type is declared.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Sige3ws36

    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSEscalao
        Inherits UpdatableEntityOfdbEscalao
        
        ''' <summary>
        ''' Backs Nome; stays Nothing when the message carries no Nome element.
        ''' </summary>
        Private nomeField As String
        
        '''<remarks/>
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                ' Stores the value as given, so a Nothing or empty name is kept as it is.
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
        ''' Backs ID; a Long value type, so it is 0 until it is set or read from a message.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' Backs ExternalID; Nothing when the message leaves it out.
        ''' </summary>
        Private externalIDField As String
        
        '''<remarks/>
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                ' Any Long is accepted here; nothing in this class checks the ID's sign or
                ' uniqueness.
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExternalID() As String
            Get
                Return Me.externalIDField
            End Get
            Set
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSRefeicao
        Inherits EntityWrapperOfIRefeicao
        
        ''' <summary>
        ''' Backs Data; as a value type, an absent element leaves Date.MinValue rather than Nothing.
        ''' </summary>
        Private dataField As Date
        
        ''' <summary>
        ''' This field and the four Integer fields after it default to 0, so a 0 read back looks the
        ''' same as a value the message did not send.
        ''' </summary>
        Private consumidasField As Integer
        
        Private marcadasField As Integer
        
        Private marcadasComMultaField As Integer
        
        Private anuladasField As Integer
        
        Private saldoField As Integer
        
        ''' <summary>
        ''' Backs NomeRefeitorio; like NomePeriodo and Nome below, it is Nothing when absent.
        ''' </summary>
        Private nomeRefeitorioField As String
        
        Private nomePeriodoField As String
        
        Private nomeField As String
        
        '''<remarks/>
        Public Property Data() As Date
            Get
                Return Me.dataField
            End Get
            Set
                ' The setter keeps any Date, Date.MinValue included, with no range check.
                Me.dataField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Consumidas() As Integer
            Get
                Return Me.consumidasField
            End Get
            Set
                ' Each count is stored as given; negative values are not refused.
                Me.consumidasField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Marcadas() As Integer
            Get
                Return Me.marcadasField
            End Get
            Set
                Me.marcadasField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MarcadasComMulta() As Integer
            Get
                Return Me.marcadasComMultaField
            End Get
            Set
                Me.marcadasComMultaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Anuladas() As Integer
            Get
                Return Me.anuladasField
            End Get
            Set
                Me.anuladasField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Saldo() As Integer
            Get
                ' Saldo is stored as sent, not computed from Marcadas, Consumidas or Anuladas in
                ' this class.
                Return Me.saldoField
            End Get
            Set
                Me.saldoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property NomeRefeitorio() As String
            Get
                Return Me.nomeRefeitorioField
            End Get
            Set
                Me.nomeRefeitorioField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property NomePeriodo() As String
            Get
                Return Me.nomePeriodoField
            End Get
            Set
                Me.nomePeriodoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18408"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSMovimento
        Inherits EntityWrapperOfPlanoCC
        
        ''' <summary>
        ''' Backs Valor; Decimal holds the amount exactly, with no binary rounding, and defaults to
        ''' 0.
        ''' </summary>
        Private valorField As Decimal
        
        Private descricaoField As String
        
        ''' <summary>
        ''' Backs Saldo, a Decimal like Valor; the class stores both as given and derives neither
        ''' from the other.
        ''' </summary>
        Private saldoField As Decimal
        
        '''<remarks/>
        Public Property Valor() As Decimal
            Get
                Return Me.valorField
            End Get
            Set
                Me.valorField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Descricao() As String
            Get
                Return Me.descricaoField
            End Get
            Set
                ' A Nothing description is kept as Nothing.
                Me.descricaoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Saldo() As Decimal
            Get
                Return Me.saldoField
            End Get
            Set
                Me.saldoField = value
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
End Namespace
