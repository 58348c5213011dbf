' Maps the sioe XML message elements onto plain .NET objects for the DataContractSerializer. Each
' class pairs private fields with pass-through properties, and the DataMember attributes decide
' which elements are written, in what order and under which names. Objects nest by reference:
' RemuneracaoMesReferencia holds arrays of MotivoRemuneracaoInferior and Suplemento, and
' SIOEResponse carries SIOEServiceError entries and is extended by
' GetDetalheFichaTrabalhadorResponse. Instances share no state and need no call order, because
' accessors store and return values without checks. Every class carries an ExtensionData slot, so
' unknown elements survive a read-then-write round trip.
Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization
Imports System.Xml.Serialization


Namespace SIOEPrivateWebService
    
    ''' <summary>
    ''' The contract name and the sioe namespace, not the class name, are what the serializer
    ''' matches on the wire. Renaming the class keeps the XML unchanged, but changing Name or
    ''' Namespace stops incoming elements from binding to this type. DebuggerStepThrough makes the
    ''' debugger step over these accessors instead of into them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Seniority", [Namespace]:="sioe")>  _
    Public Class Seniority
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        ''' <summary>
        ''' Filled by the serializer with any elements it reads but cannot map to a member,
        ''' including known members that arrive out of sequence. They are written back out when the
        ''' object is serialized again, so data from a newer schema is not lost when the object
        ''' passes through this code.
        ''' </summary>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Nullable so that "no value received" (Nothing) is distinct from zero. Because
        ''' EmitDefaultValue is false and the default of a Nullable is Nothing, a value of 0 is
        ''' still written, while Nothing leaves the element out entirely.
        ''' </summary>
        Private seniorityYearsField As System.Nullable(Of Integer)
        
        Private seniorityMonthsField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Same Nullable rule as the other two fields: Nothing means the date element is absent,
        ''' and any real date, even the smallest one, is written.
        ''' </summary>
        Private seniorityDateField As System.Nullable(Of Date)
        
        '''<summary>
        '''Gets or sets structure that contains extra data.
        '''</summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                ' Returned to the serializer on write so that it can append the preserved unknown
                ' elements after the known members.
                Return Me.extensionDataField
            End Get
            Set
                ' Assigned by the serializer during a read. Replacing or clearing it by hand
                ' discards whatever unknown content was captured.
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The wire name comes from the property name, with its lowercase first letter kept, and
        ''' XML matching is case-sensitive, so renaming this property changes the contract. Members
        ''' with no Order come first. The element sequence here is therefore seniorityYears, then
        ''' seniorityMonths (Order 1), then seniorityDate (Order 2).
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property seniorityYears() As System.Nullable(Of Integer)
            Get
                Return Me.seniorityYearsField
            End Get
            Set
                Me.seniorityYearsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1 places this element after every member that has no Order. An incoming message
        ''' with seniorityMonths before seniorityYears would not bind this member; it would land in
        ''' ExtensionData.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=1)>  _
        Public Property seniorityMonths() As System.Nullable(Of Integer)
            Get
                Return Me.seniorityMonthsField
            End Get
            Set
                Me.seniorityMonthsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2, so this is the last element of the contract. A new member added after it needs
        ''' Order 3 or higher to keep the existing sequence.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=2)>  _
        Public Property seniorityDate() As System.Nullable(Of Date)
            Get
                Return Me.seniorityDateField
            End Get
            Set
                Me.seniorityDateField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds three independent values with no Order set. Their wire sequence is therefore purely
    ''' alphabetical by property name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SituacaoEntidadeOrigem", [Namespace]:="sioe")>  _
    Public Class SituacaoEntidadeOrigem
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Nothing here means the start-date element was absent from the message, not that it holds
        ''' a default date.
        ''' </summary>
        Private DataInicioSituacaoField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' A String with EmitDefaultValue false: Nothing is omitted on write, but an empty string
        ''' is not the default and is still written as an empty element.
        ''' </summary>
        Private SituacaoProfissaoField As String
        
        Private TipoContratoField As String
        
        '''<summary>
        '''Gets or sets structure that contains extra data.
        '''</summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' With no Order on any member, the serializer sorts by name: DataInicioSituacao,
        ''' SituacaoProfissao, TipoContrato. Renaming one of them can therefore move its element and
        ''' break sequence matching with the other side.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property DataInicioSituacao() As System.Nullable(Of Date)
            Get
                Return Me.DataInicioSituacaoField
            End Get
            Set
                Me.DataInicioSituacaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No validation is applied. Any string, including one outside whatever code list the other
        ''' side expects, is stored and sent unchanged.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property SituacaoProfissao() As String
            Get
                Return Me.SituacaoProfissaoField
            End Get
            Set
                Me.SituacaoProfissaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Sorted last among the three because T follows D and S alphabetically.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property TipoContrato() As String
            Get
                Return Me.TipoContratoField
            End Get
            Set
                Me.TipoContratoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the same four members as CategoriaProfissionalExercicioFuncoes plus a base
    ''' remuneration amount. It is nonetheless a separate contract with its own name, so the two
    ''' types cannot be swapped on the wire.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CategoriaProfissionalOrigem", [Namespace]:="sioe")>  _
    Public Class CategoriaProfissionalOrigem
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private DataInicioField As System.Nullable(Of Date)
        
        Private CargoField As String
        
        Private CarreiraField As String
        
        Private CategoriaField As String
        
        ''' <summary>
        ''' Declared as Double, while the remuneration amounts in RemuneracaoMesReferencia use
        ''' Decimal. Code that copies between the two needs an explicit conversion.
        ''' </summary>
        Private RemuneracaoBaseCategoriaField As System.Nullable(Of Double)
        
        '''<summary>
        '''Gets or sets structure that contains extra data.
        '''</summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The only member without Order, so it is written first. Cargo, Carreira, Categoria and
        ''' RemuneracaoBaseCategoria then follow by their Order values 1 to 4.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property DataInicio() As System.Nullable(Of Date)
            Get
                Return Me.DataInicioField
            End Get
            Set
                Me.DataInicioField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1: the element must follow DataInicio in incoming XML to be bound to this
        ''' property.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=1)>  _
        Public Property Cargo() As String
            Get
                Return Me.CargoField
            End Get
            Set
                Me.CargoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2. Cargo, Carreira and Categoria would also sort alphabetically in this same
        ''' sequence, but it is the Order values that fix it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=2)>  _
        Public Property Carreira() As String
            Get
                Return Me.CarreiraField
            End Get
            Set
                Me.CarreiraField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=3)>  _
        Public Property Categoria() As String
            Get
                Return Me.CategoriaField
            End Get
            Set
                Me.CategoriaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 4 makes this the final element. Nothing omits it, while 0.0 is still written
        ''' because the default of a Nullable is Nothing, not zero.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=4)>  _
        Public Property RemuneracaoBaseCategoria() As System.Nullable(Of Double)
            Get
                Return Me.RemuneracaoBaseCategoriaField
            End Get
            Set
                Me.RemuneracaoBaseCategoriaField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Stores a years-and-months length with an update date. The two counts are kept separately and
    ''' are never combined or normalised; for example, Meses = 14 is stored and sent as 14.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="AntiguidadeCarreiraOrigem", [Namespace]:="sioe")>  _
    Public Class AntiguidadeCarreiraOrigem
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Nothing means the element was not sent. Zero years is a real value and is written.
        ''' </summary>
        Private AnosField As System.Nullable(Of Integer)
        
        Private MesesField As System.Nullable(Of Integer)
        
        Private DataAtualizacaoField As System.Nullable(Of Date)
        
        '''<summary>
        '''Gets or sets structure that contains extra data.
        '''</summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Anos and Meses both lack an Order, so they sort by name (A before M) and come before
        ''' DataAtualizacao. The wire sequence is Anos, Meses, DataAtualizacao.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property Anos() As System.Nullable(Of Integer)
            Get
                Return Me.AnosField
            End Get
            Set
                Me.AnosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any Integer is accepted, including negative values or values above 11, because the
        ''' setter only stores the value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property Meses() As System.Nullable(Of Integer)
            Get
                Return Me.MesesField
            End Get
            Set
                Me.MesesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2 with no member at Order 1: only the relative order matters to the serializer, so
        ''' the gap has no effect on the XML.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=2)>  _
        Public Property DataAtualizacao() As System.Nullable(Of Date)
            Get
                Return Me.DataAtualizacaoField
            End Get
            Set
                Me.DataAtualizacaoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Describes the exercise of functions with a mix of codes and one tri-state flag. Its wire
    ''' sequence is IRCT (no Order), then AplicabilidadeIRCT, ProfissaoCPP and remoteWorkRegime by
    ''' Order 1 to 3.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SituacaoProfissionalExercicioFuncoes", [Namespace]:="sioe")>  _
    Public Class SituacaoProfissionalExercicioFuncoes
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private IRCTField As String
        
        ''' <summary>
        ''' Nullable(Of Boolean) has three states. Nothing omits the element, False is still written
        ''' as false, and True is written as true, so "not stated" and "not applicable" stay
        ''' distinguishable.
        ''' </summary>
        Private AplicabilidadeIRCTField As System.Nullable(Of Boolean)
        
        Private ProfissaoCPPField As String
        
        Private remoteWorkRegimeField As String
        
        '''<summary>
        '''Gets or sets structure that contains extra data.
        '''</summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written first as the only member without Order. Nothing suppresses the element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property IRCT() As String
            Get
                Return Me.IRCTField
            End Get
            Set
                Me.IRCTField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Stored independently of IRCT. Nothing ties the flag to whether an IRCT value is present.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=1)>  _
        Public Property AplicabilidadeIRCT() As System.Nullable(Of Boolean)
            Get
                Return Me.AplicabilidadeIRCTField
            End Get
            Set
                Me.AplicabilidadeIRCTField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=2)>  _
        Public Property ProfissaoCPP() As String
            Get
                Return Me.ProfissaoCPPField
            End Get
            Set
                Me.ProfissaoCPPField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The lowercase wire name is taken from the property name as written. Changing its case
        ''' would stop matching the element in incoming XML.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=3)>  _
        Public Property remoteWorkRegime() As String
            Get
                Return Me.remoteWorkRegimeField
            End Get
            Set
                Me.remoteWorkRegimeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Same four members and order as CategoriaProfissionalOrigem, but without the remuneration
    ''' amount, under its own contract name in the sioe namespace.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CategoriaProfissionalExercicioFuncoes", [Namespace]:="sioe")>  _
    Public Class CategoriaProfissionalExercicioFuncoes
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private DataInicioField As System.Nullable(Of Date)
        
        Private CargoField As String
        
        Private CarreiraField As String
        
        Private CategoriaField As String
        
        '''<summary>
        '''Gets or sets structure that contains extra data.
        '''</summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No Order, so it is written before Cargo (1), Carreira (2) and Categoria (3).
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property DataInicio() As System.Nullable(Of Date)
            Get
                Return Me.DataInicioField
            End Get
            Set
                Me.DataInicioField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=1)>  _
        Public Property Cargo() As String
            Get
                Return Me.CargoField
            End Get
            Set
                Me.CargoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=2)>  _
        Public Property Carreira() As String
            Get
                Return Me.CarreiraField
            End Get
            Set
                Me.CarreiraField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=3)>  _
        Public Property Categoria() As String
            Get
                Return Me.CategoriaField
            End Get
            Set
                Me.CategoriaField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Groups the remuneration-position data. Its wire sequence is DataUltimaAlteracaoRemuneracao
    ''' (no Order) followed by AnoUltimaAvaliacao, RegimePontos and NumeroPontosAvaliacao at Orders
    ''' 1 to 3.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PosicionamentoRemuneratorio", [Namespace]:="sioe")>  _
    Public Class PosicionamentoRemuneratorio
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private DataUltimaAlteracaoRemuneracaoField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' A plain Integer year with no range check. A value such as 0 is still emitted, since only
        ''' Nothing is suppressed.
        ''' </summary>
        Private AnoUltimaAvaliacaoField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Tri-state flag: Nothing omits the element, and False is sent explicitly.
        ''' </summary>
        Private RegimePontosField As System.Nullable(Of Boolean)
        
        ''' <summary>
        ''' Decimal keeps fractional points exact. For example, 12.5 is serialized as 12.5, with no
        ''' binary rounding.
        ''' </summary>
        Private NumeroPontosAvaliacaoField As System.Nullable(Of Decimal)
        
        '''<summary>
        '''Gets or sets structure that contains extra data.
        '''</summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property DataUltimaAlteracaoRemuneracao() As System.Nullable(Of Date)
            Get
                Return Me.DataUltimaAlteracaoRemuneracaoField
            End Get
            Set
                Me.DataUltimaAlteracaoRemuneracaoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=1)>  _
        Public Property AnoUltimaAvaliacao() As System.Nullable(Of Integer)
            Get
                Return Me.AnoUltimaAvaliacaoField
            End Get
            Set
                Me.AnoUltimaAvaliacaoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=2)>  _
        Public Property RegimePontos() As System.Nullable(Of Boolean)
            Get
                Return Me.RegimePontosField
            End Get
            Set
                Me.RegimePontosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Last in the sequence at Order 3. It is stored independently of RegimePontos, so a points
        ''' value can be present even when RegimePontos is False or Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=3)>  _
        Public Property NumeroPontosAvaliacao() As System.Nullable(Of Decimal)
            Get
                Return Me.NumeroPontosAvaliacaoField
            End Get
            Set
                Me.NumeroPontosAvaliacaoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Working-time regime values. Regime has no Order and comes first, followed by
    ''' PeriodoNormalTrabalhoSemanal, DuracaoTempoTrabalho and OrganizacaoTempoTrabalho at Orders 1
    ''' to 3.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="RegimeDuracaoTrabalho", [Namespace]:="sioe")>  _
    Public Class RegimeDuracaoTrabalho
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private RegimeField As String
        
        ''' <summary>
        ''' A whole number with no range check. A weekly period of 0 is written, while Nothing omits
        ''' the element.
        ''' </summary>
        Private PeriodoNormalTrabalhoSemanalField As System.Nullable(Of Integer)
        
        Private DuracaoTempoTrabalhoField As String
        
        Private OrganizacaoTempoTrabalhoField As String
        
        '''<summary>
        '''Gets or sets structure that contains extra data.
        '''</summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property Regime() As String
            Get
                Return Me.RegimeField
            End Get
            Set
                Me.RegimeField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=1)>  _
        Public Property PeriodoNormalTrabalhoSemanal() As System.Nullable(Of Integer)
            Get
                Return Me.PeriodoNormalTrabalhoSemanalField
            End Get
            Set
                Me.PeriodoNormalTrabalhoSemanalField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=2)>  _
        Public Property DuracaoTempoTrabalho() As String
            Get
                Return Me.DuracaoTempoTrabalhoField
            End Get
            Set
                Me.DuracaoTempoTrabalhoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=3)>  _
        Public Property OrganizacaoTempoTrabalho() As String
            Get
                Return Me.OrganizacaoTempoTrabalhoField
            End Get
            Set
                Me.OrganizacaoTempoTrabalhoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The largest contract here. It mixes codes, Decimal amounts, hour counts and two nested
    ''' arrays, and its members are written strictly in the sequence set by the Order values below.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="RemuneracaoMesReferencia", [Namespace]:="sioe")>  _
    Public Class RemuneracaoMesReferencia
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private NivelRemuneratorioField As String
        
        Private PosicaoField As String
        
        Private EscalaoField As String
        
        Private IndiceField As String
        
        Private RemuneracaoBaseDevidaField As System.Nullable(Of Decimal)
        
        Private RemuneracaoBaseEfetivamentePagaField As System.Nullable(Of Decimal)
        
        ''' <summary>
        ''' An array of nested contracts. It is serialized as one wrapper element named after the
        ''' property, with one child element per entry named after the item contract,
        ''' MotivoRemuneracaoInferior.
        ''' </summary>
        Private MotivosRemuneracaoInferiorField() As MotivoRemuneracaoInferior
        
        Private NumeroHorasNormaisRemuneradasField As System.Nullable(Of Integer)
        
        Private NumeroHorasEfetivamenteTrabalhadasField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Same array shape as the motives: a Suplementos wrapper holding one Suplemento child per
        ''' entry.
        ''' </summary>
        Private SuplementosField() As Suplemento
        
        Private RemuneracaoHorasSuplementaresField As System.Nullable(Of Decimal)
        
        Private NumeroHorasSuplementaresField As System.Nullable(Of Integer)
        
        '''<summary>
        '''Gets or sets structure that contains extra data.
        '''</summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' NivelRemuneratorio and Posicao both lack an Order, so they sort alphabetically (N before
        ''' P) and precede Escalao (2). Order 1 is unused, which has no effect on the output.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property NivelRemuneratorio() As String
            Get
                Return Me.NivelRemuneratorioField
            End Get
            Set
                Me.NivelRemuneratorioField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Stored as a String, so a numeric-looking position such as 3 is sent as text exactly as
        ''' assigned.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property Posicao() As String
            Get
                Return Me.PosicaoField
            End Get
            Set
                Me.PosicaoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2 puts this element right after Posicao. An incoming Escalao placed before Posicao
        ''' would not be bound.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=2)>  _
        Public Property Escalao() As String
            Get
                Return Me.EscalaoField
            End Get
            Set
                Me.EscalaoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=3)>  _
        Public Property Indice() As String
            Get
                Return Me.IndiceField
            End Get
            Set
                Me.IndiceField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Kept separate from RemuneracaoBaseEfetivamentePaga. This class never compares or
        ''' subtracts the two, so any difference between due and paid has to be worked out by the
        ''' caller.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=4)>  _
        Public Property RemuneracaoBaseDevida() As System.Nullable(Of Decimal)
            Get
                Return Me.RemuneracaoBaseDevidaField
            End Get
            Set
                Me.RemuneracaoBaseDevidaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 5, immediately followed by the array of reasons at Order 6.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=5)>  _
        Public Property RemuneracaoBaseEfetivamentePaga() As System.Nullable(Of Decimal)
            Get
                Return Me.RemuneracaoBaseEfetivamentePagaField
            End Get
            Set
                Me.RemuneracaoBaseEfetivamentePagaField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The getter hands back the same array instance it stores, so changing an element through
        ''' the returned reference changes this object. Nothing omits the wrapper, while an empty
        ''' array writes an empty wrapper element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=6)>  _
        Public Property MotivosRemuneracaoInferior() As MotivoRemuneracaoInferior()
            Get
                Return Me.MotivosRemuneracaoInferiorField
            End Get
            Set
                Me.MotivosRemuneracaoInferiorField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Hour counts are whole numbers. A value of 0 is still written, because only Nothing is
        ''' suppressed.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=7)>  _
        Public Property NumeroHorasNormaisRemuneradas() As System.Nullable(Of Integer)
            Get
                Return Me.NumeroHorasNormaisRemuneradasField
            End Get
            Set
                Me.NumeroHorasNormaisRemuneradasField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=8)>  _
        Public Property NumeroHorasEfetivamenteTrabalhadas() As System.Nullable(Of Integer)
            Get
                Return Me.NumeroHorasEfetivamenteTrabalhadasField
            End Get
            Set
                Me.NumeroHorasEfetivamenteTrabalhadasField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 9: the supplements wrapper sits between the two hour counts and the
        ''' supplementary-hours pay. Like the motives array, it returns the stored reference rather
        ''' than a copy.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=9)>  _
        Public Property Suplementos() As Suplemento()
            Get
                Return Me.SuplementosField
            End Get
            Set
                Me.SuplementosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Kept independent of NumeroHorasSuplementares. For example, 2 hours and 30.00 are stored
        ''' side by side with no rate computed.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=10)>  _
        Public Property RemuneracaoHorasSuplementares() As System.Nullable(Of Decimal)
            Get
                Return Me.RemuneracaoHorasSuplementaresField
            End Get
            Set
                Me.RemuneracaoHorasSuplementaresField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order 11 makes this the final element of the contract.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false, Order:=11)>  _
        Public Property NumeroHorasSuplementares() As System.Nullable(Of Integer)
            Get
                Return Me.NumeroHorasSuplementaresField
            End Get
            Set
                Me.NumeroHorasSuplementaresField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A single-member contract that exists to be an item of
    ''' RemuneracaoMesReferencia.MotivosRemuneracaoInferior. Its contract name also supplies the
    ''' element name of each array item.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="MotivoRemuneracaoInferior", [Namespace]:="sioe")>  _
    Public Class MotivoRemuneracaoInferior
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private MotivoField As String
        
        '''<summary>
        '''Gets or sets structure that contains extra data.
        '''</summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing omits the element, which leaves an empty MotivoRemuneracaoInferior item inside
        ''' the array.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property Motivo() As String
            Get
                Return Me.MotivoField
            End Get
            Set
                Me.MotivoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Item type of RemuneracaoMesReferencia.Suplementos. Each entry pairs a type code with an
    ''' amount and a regular-character flag.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Suplemento", [Namespace]:="sioe")>  _
    Public Class Suplemento
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private CaracterRegularField As System.Nullable(Of Boolean)
        
        Private TipoSuplementoField As String
        
        Private ValorField As System.Nullable(Of Decimal)
        
        '''<summary>
        '''Gets or sets structure that contains extra data.
        '''</summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' None of the three members has an Order, so the wire sequence is alphabetical:
        ''' CaracterRegular, TipoSuplemento, Valor.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property CaracterRegular() As System.Nullable(Of Boolean)
            Get
                Return Me.CaracterRegularField
            End Get
            Set
                Me.CaracterRegularField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
        Public Property TipoSuplemento() As String
            Get
                Return Me.TipoSuplementoField
            End Get
            Set
                Me.TipoSuplementoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Decimal amount with no sign or range check. Nothing omits it, while 0 is written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute([EmitDefaultValue]:=false)>  _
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
    ''' Base contract for responses. KnownType lists the derived response classes, so that when a
    ''' member or operation is declared as SIOEResponse, the serializer can read or write any of
    ''' them, identified by xsi:type. A new derived response must be added here, or the serializer
    ''' rejects it in that position.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SIOEResponse", [Namespace]:="sioe"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(GetAtividadeSocialResponse)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SearchSaidaTrabalhadorResponse)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SearchFichaTrabalhadorResponse)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ListPeriodosReferenciaFichaTrabalhadorResponse)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(GetDetalheFichaTrabalhadorResponse))>  _
    Public Class SIOEResponse
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Holds the error entries carried alongside the success flag. The getter returns the
        ''' stored array itself, not a copy.
        ''' </summary>
        Private ErrosField() As SIOEServiceError
        
        ''' <summary>
        ''' A non-nullable Boolean, so an absent element reads as False, the same as an explicit
        ''' false.
        ''' </summary>
        Private SucessoField As Boolean
        
        '''<summary>
        '''Gets or sets structure that contains extra data.
        '''</summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike the other members in this file, EmitDefaultValue is left at true, so the element
        ''' is always written. When the array is Nothing, it is written as a nil element instead of
        ''' being omitted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Erros() As SIOEServiceError()
            Get
                Return Me.ErrosField
            End Get
            Set
                Me.ErrosField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written, even when False. Erros comes before Sucesso because neither has an Order
        ''' and E sorts before S.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Sucesso() As Boolean
            Get
                Return Me.SucessoField
            End Get
            Set
                Me.SucessoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A derived response in a different XML namespace from its base. Inherited Erros and Sucesso
    ''' are written first in the sioe namespace, and then Estado and FichaTrabalhador follow in this
    ''' class's namespace. ExtensionData is inherited from SIOEResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="GetDetalheFichaTrabalhadorResponse", [Namespace]:="http://schemas.datacontract.org/2004/07/SIOE.Plus.Web.FacedWS.DataModel.Response")>  _
    Public Class GetDetalheFichaTrabalhadorResponse
        Inherits SIOEResponse
        
        ''' <summary>
        ''' Always written. Nothing becomes a nil element, because EmitDefaultValue is not turned
        ''' off.
        ''' </summary>
        Private EstadoField As String
        
        ''' <summary>
        ''' Holds the nested FichaTrabalhador contract by reference, and is also always written, as
        ''' nil when Nothing.
        ''' </summary>
        Private FichaTrabalhadorField As FichaTrabalhador
        
        ''' <summary>
        ''' No Order on either member, so after the base-class elements they sort alphabetically:
        ''' Estado, then FichaTrabalhador.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Estado() As String
            Get
                Return Me.EstadoField
            End Get
            Set
                Me.EstadoField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FichaTrabalhador() As FichaTrabalhador
            Get
                Return Me.FichaTrabalhadorField
            End Get
            Set
                Me.FichaTrabalhadorField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One error entry inside SIOEResponse.Erros. It pairs a numeric code with a message and is
    ''' read or written like any other nested contract.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SIOEServiceError", [Namespace]:="sioe")>  _
    Public Class SIOEServiceError
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject
        
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' A non-nullable Integer, so a missing Codigo element reads as 0 and cannot be told apart
        ''' from an explicit 0.
        ''' </summary>
        Private CodigoField As Integer
        
        Private MensagemField As String
        
        '''<summary>
        '''Gets or sets structure that contains extra data.
        '''</summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written, even as 0, because EmitDefaultValue is not disabled. It is written
        ''' before Mensagem by alphabetical order.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Codigo() As Integer
            Get
                Return Me.CodigoField
            End Get
            Set
                Me.CodigoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as a nil element when Nothing. Any text, including an empty string, is kept as
        ''' received.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Mensagem() As String
            Get
                Return Me.MensagemField
            End Get
            Set
                Me.MensagemField = value
            End Set
        End Property
    End Class
    
End Namespace
