' Defines the data classes that carry products, document lines, third parties, documents, users,
' school classes, years and teaching regimes as XML between this program and a SOAP web service in
' the tempuri.org namespace. Each class keeps private fields behind properties whose setters store
' the value and then pass the property's own name to RaisePropertyChanged, inherited through the
' base classes. The XmlElement and XmlArray Order values fix the sequence in which XmlSerializer
' writes each class's elements, with inherited elements ahead of the class's own. The XmlInclude
' attributes on the wrapper bases let a member typed as a base carry a derived instance, tagged
' with xsi:type. The objects nest: a document holds its user, third party and lines; a user holds
' a class; and a class holds a year, a cycle and a regime.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sige3ws36
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSProduto
        Inherits UpdatableEntityOfProduto
        
        ''' <summary>
        ''' Starts as Nothing, and XmlSerializer writes no Nome element while it stays Nothing, so
        ''' the service gets no name element at all rather than an empty one.
        ''' </summary>
        Private nomeField As String
        
        ''' <summary>
        ''' An enum field starts at its zero value. Because value-type fields here have no matching
        ''' Specified flag, Tipo is always written, even when no caller ever set it.
        ''' </summary>
        Private tipoField As ProdutoTipos
        
        ''' <summary>
        ''' Holds the nested family object, serialized as a child element with its own fields. A
        ''' Nothing reference leaves the Familia element out entirely.
        ''' </summary>
        Private familiaField As WSFamilia
        
        ''' <summary>
        ''' The Boolean flags in this class default to False and are always serialized, so the
        ''' receiving side cannot tell an unset flag from one set to False.
        ''' </summary>
        Private contaParaIRSField As Boolean
        
        Private podeVenderField As Boolean
        
        Private precoVariavelField As Boolean
        
        ''' <summary>
        ''' PrecoComIva is independent of Preco. No member computes one from the other using
        ''' IvaTaxa. For example, a new product with Preco set to 10 and IvaTaxa set to 23 still
        ''' carries PrecoComIva 0 until a caller assigns it.
        ''' </summary>
        Private precoComIvaField As Decimal
        
        ''' <summary>
        ''' The rate is a Double while both prices are Decimal. Mixing them in arithmetic gives a
        ''' Double, and under Option Strict Off assigning that result back to a Decimal property
        ''' narrows silently instead of failing to compile.
        ''' </summary>
        Private ivaTaxaField As Double
        
        Private codigoField As String
        
        Private precoField As Decimal
        
        ''' <summary>
        ''' Stored on its own. No member here reads it to choose between Preco and PrecoComIva, so
        ''' callers decide what it means for the two prices.
        ''' </summary>
        Private ivaIncluidoField As Boolean
        
        ''' <summary>
        ''' Not checked against Stock. A product with ControlaStock False still carries and
        ''' serializes whatever value Stock holds.
        ''' </summary>
        Private controlaStockField As Boolean
        
        ''' <summary>
        ''' Not tied to Componentes. IsComposto can be True while Componentes is Nothing, or False
        ''' while Componentes has items; keeping them consistent is up to the caller.
        ''' </summary>
        Private isCompostoField As Boolean
        
        ''' <summary>
        ''' Nothing until assigned. XmlArray wraps the items in a Grupos element: a Nothing array is
        ''' left out of the XML, while a zero-length array is written as an empty Grupos element.
        ''' </summary>
        Private gruposField() As WSProdutoGrupo
        
        ''' <summary>
        ''' The components are themselves WSProduto objects, so a product tree nests recursively in
        ''' the XML. XmlSerializer throws InvalidOperationException on a circular reference, so a
        ''' product must never appear among its own components at any depth.
        ''' </summary>
        Private componentesField() As WSProduto
        
        ''' <summary>
        ''' Stock is a Double, so fractional quantities are kept as given. Negative values are
        ''' accepted too, since no setter in this class checks a range.
        ''' </summary>
        Private stockField As Double
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nome() As String
            Get
                ' The getters in this file return the backing field directly, with no lazy loading
                ' or copying, so reading a property never triggers RaisePropertyChanged.
                Return Me.nomeField
            End Get
            Set
                ' The field is written before the notification call, so any code that reacts to it
                ' and reads Nome back sees the new value.
                Me.nomeField = value
                ' The compiler does not check this literal against the property name, so renaming
                ' the property means updating the string by hand. No comparison with the old value
                ' is made, so assigning the same name again still makes the call.
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Tipo() As ProdutoTipos
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
                ' Any value of the enum type is stored, including numbers with no named member,
                ' because VB enums accept any value of their underlying type.
                Me.RaisePropertyChanged("Tipo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Familia() As WSFamilia
            Get
                Return Me.familiaField
            End Get
            Set
                ' Only replacing the whole Familia object goes through this setter. Changing a
                ' property of the WSFamilia already held does not notify "Familia" on the product.
                Me.familiaField = value
                Me.RaisePropertyChanged("Familia")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property ContaParaIRS() As Boolean
            Get
                Return Me.contaParaIRSField
            End Get
            Set
                Me.contaParaIRSField = value
                Me.RaisePropertyChanged("ContaParaIRS")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property PodeVender() As Boolean
            Get
                Return Me.podeVenderField
            End Get
            Set
                Me.podeVenderField = value
                Me.RaisePropertyChanged("PodeVender")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property PrecoVariavel() As Boolean
            Get
                Return Me.precoVariavelField
            End Get
            Set
                Me.precoVariavelField = value
                Me.RaisePropertyChanged("PrecoVariavel")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property PrecoComIva() As Decimal
            Get
                Return Me.precoComIvaField
            End Get
            Set
                ' Only "PrecoComIva" is notified here. Preco is not recomputed, so no notification
                ' for Preco follows a change to the price with the rate included.
                Me.precoComIvaField = value
                Me.RaisePropertyChanged("PrecoComIva")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property IvaTaxa() As Double
            Get
                Return Me.ivaTaxaField
            End Get
            Set
                ' Any Double is accepted, including negative values, NaN and infinities.
                ' XmlSerializer writes the special values as NaN, INF and -INF.
                Me.ivaTaxaField = value
                Me.RaisePropertyChanged("IvaTaxa")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property Codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
                Me.RaisePropertyChanged("Codigo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property Preco() As Decimal
            Get
                Return Me.precoField
            End Get
            Set
                ' Decimal keeps values such as 0.10 exact, unlike the Double fields. Because Preco
                ' has no Specified flag, 0 is sent for a price that was never set.
                Me.precoField = value
                Me.RaisePropertyChanged("Preco")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property IvaIncluido() As Boolean
            Get
                Return Me.ivaIncluidoField
            End Get
            Set
                Me.ivaIncluidoField = value
                Me.RaisePropertyChanged("IvaIncluido")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=11)>  _
        Public Property ControlaStock() As Boolean
            Get
                Return Me.controlaStockField
            End Get
            Set
                Me.controlaStockField = value
                Me.RaisePropertyChanged("ControlaStock")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=12)>  _
        Public Property IsComposto() As Boolean
            Get
                Return Me.isCompostoField
            End Get
            Set
                Me.isCompostoField = value
                Me.RaisePropertyChanged("IsComposto")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=13)>  _
        Public Property Grupos() As WSProdutoGrupo()
            Get
                ' Returns the live array, not a copy. Replacing an element through the returned
                ' reference changes this product without calling the setter and without notifying
                ' "Grupos".
                Return Me.gruposField
            End Get
            Set
                Me.gruposField = value
                Me.RaisePropertyChanged("Grupos")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=14)>  _
        Public Property Componentes() As WSProduto()
            Get
                Return Me.componentesField
            End Get
            Set
                ' The array reference is stored as given, so the caller and this product share it.
                ' Element changes the caller makes to that array afterwards show up here without
                ' any notification.
                Me.componentesField = value
                Me.RaisePropertyChanged("Componentes")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=15)>  _
        Public Property Stock() As Double
            Get
                Return Me.stockField
            End Get
            Set
                ' Stock gets its own notification name, separate from ControlaStock. A change to
                ' either one does not report the other.
                Me.stockField = value
                Me.RaisePropertyChanged("Stock")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSDocumentoLinha)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfDocumentoLinha
        Inherits WSBase
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSDocumentoLinha
        Inherits EntityWrapperOfDocumentoLinha
        
        ''' <summary>
        ''' The product name is copied onto the line as plain text, not linked to a WSProduto. It
        ''' keeps whatever value was set, whatever later happens to any product object.
        ''' </summary>
        Private produtoNomeField As String
        
        ''' <summary>
        ''' Starts at 0 on a new line and is always serialized. The service therefore receives ID 0
        ''' for a line whose ID was never assigned.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' Quantity is a Double, so fractional amounts are allowed. No member multiplies it into
        ''' Total or applies Desconto to it.
        ''' </summary>
        Private quantField As Double
        
        ''' <summary>
        ''' The line total is stored, not computed. A line with Quant 2 and a Total left at 0 is
        ''' sent as exactly 2 and 0, so the caller must fill Total itself.
        ''' </summary>
        Private totalField As Decimal
        
        ''' <summary>
        ''' Double with no range check. Nothing in this class fixes whether the value is an amount
        ''' or a proportion, and nothing applies it to Total.
        ''' </summary>
        Private descontoField As Double
        
        ''' <summary>
        ''' Held per line, separate from the product's own IvaTaxa. Changing a product's rate does
        ''' not update lines already built.
        ''' </summary>
        Private ivaTaxaField As Double
        
        Private tipoField As DocumentoLinhaTipos
        
        ''' <summary>
        ''' Separate from ProdutoNome. The line keeps both strings, and nothing checks that they
        ''' describe the same product.
        ''' </summary>
        Private codigoField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ProdutoNome() As String
            Get
                Return Me.produtoNomeField
            End Get
            Set
                Me.produtoNomeField = value
                Me.RaisePropertyChanged("ProdutoNome")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                ' Each class in this file has its own "ID" literal. The string names the property
                ' on this object only, so a line's ID and a document's ID notify independently.
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Quant() As Double
            Get
                Return Me.quantField
            End Get
            Set
                Me.quantField = value
                Me.RaisePropertyChanged("Quant")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Total() As Decimal
            Get
                Return Me.totalField
            End Get
            Set
                ' Only "Total" is notified. The owning WSDocumento's Total is not changed or
                ' notified when a line total changes, because the line holds no reference to its
                ' document.
                Me.totalField = value
                Me.RaisePropertyChanged("Total")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property Desconto() As Double
            Get
                Return Me.descontoField
            End Get
            Set
                Me.descontoField = value
                Me.RaisePropertyChanged("Desconto")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property IvaTaxa() As Double
            Get
                Return Me.ivaTaxaField
            End Get
            Set
                Me.ivaTaxaField = value
                Me.RaisePropertyChanged("IvaTaxa")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property Tipo() As DocumentoLinhaTipos
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
                Me.RaisePropertyChanged("Tipo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property Codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
                Me.RaisePropertyChanged("Codigo")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSTerceiro)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfTerceiro
        Inherits WSBase
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSTerceiro
        Inherits EntityWrapperOfTerceiro
        
        ''' <summary>
        ''' Enum value, written even when unset because it is a value type. Its declaration order
        ''' puts it before Nome in the third party's XML.
        ''' </summary>
        Private tipoField As TerceiroTipos
        
        ''' <summary>
        ''' Nothing by default. A third party with no name serializes with only Tipo among its own
        ''' elements.
        ''' </summary>
        Private nomeField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Tipo() As TerceiroTipos
            Get
                Return Me.tipoField
            End Get
            Set
                ' The value is stored and then "Tipo" is passed on, in that order, like every
                ' other setter in this file.
                Me.tipoField = value
                Me.RaisePropertyChanged("Tipo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSDocumento)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfDocumento
        Inherits WSBase
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSDocumento
        Inherits EntityWrapperOfDocumento
        
        ''' <summary>
        ''' Nests the whole WSUtilizador, with all its fields, inside each serialized document. A
        ''' Nothing reference leaves the element out.
        ''' </summary>
        Private utilizadorField As WSUtilizador
        
        ''' <summary>
        ''' The third party is nested as a full object, not as an id. A Nothing value omits the
        ''' Terceiro element.
        ''' </summary>
        Private terceiroField As WSTerceiro
        
        ''' <summary>
        ''' Data and DataCriacao are independent. Neither is filled automatically, so a new document
        ''' carries Date.MinValue in both until they are assigned, and XmlSerializer writes that
        ''' value as 0001-01-01T00:00:00.
        ''' </summary>
        Private dataField As Date
        
        Private dataCriacaoField As Date
        
        ''' <summary>
        ''' Kept as a bare Long id rather than a nested object, unlike Utilizador and Terceiro, so
        ''' only the number travels in the XML.
        ''' </summary>
        Private postoIDField As Long
        
        ''' <summary>
        ''' Not summed from Linhas. A document with two lines whose totals are 5 and 7 still reports
        ''' 0 until a caller sets Total to 12.
        ''' </summary>
        Private totalField As Decimal
        
        ''' <summary>
        ''' Enum of document kinds. It starts at its zero value, which is written whenever the
        ''' caller leaves it unset.
        ''' </summary>
        Private tipoDocumentoField As TiposDocumento
        
        ''' <summary>
        ''' The document's own identifier, declared after TipoDocumento. With Order 7 it is written
        ''' near the end of the element list, not first.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' Nothing until assigned. XmlArray writes the lines inside a Linhas element, each one in
        ''' the order it holds in the array.
        ''' </summary>
        Private linhasField() As WSDocumentoLinha
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Utilizador() As WSUtilizador
            Get
                Return Me.utilizadorField
            End Get
            Set
                Me.utilizadorField = value
                Me.RaisePropertyChanged("Utilizador")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Terceiro() As WSTerceiro
            Get
                Return Me.terceiroField
            End Get
            Set
                Me.terceiroField = value
                Me.RaisePropertyChanged("Terceiro")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Data() As Date
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
                Me.RaisePropertyChanged("Data")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property DataCriacao() As Date
            Get
                Return Me.dataCriacaoField
            End Get
            Set
                Me.dataCriacaoField = value
                Me.RaisePropertyChanged("DataCriacao")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property PostoID() As Long
            Get
                Return Me.postoIDField
            End Get
            Set
                Me.postoIDField = value
                Me.RaisePropertyChanged("PostoID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property Total() As Decimal
            Get
                Return Me.totalField
            End Get
            Set
                Me.totalField = value
                Me.RaisePropertyChanged("Total")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property TipoDocumento() As TiposDocumento
            Get
                Return Me.tipoDocumentoField
            End Get
            Set
                Me.tipoDocumentoField = value
                Me.RaisePropertyChanged("TipoDocumento")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=8)>  _
        Public Property Linhas() As WSDocumentoLinha()
            Get
                Return Me.linhasField
            End Get
            Set
                ' Arrays cannot grow in place, so adding a line means building a new array and
                ' assigning it here. That is the only path that notifies "Linhas".
                Me.linhasField = value
                Me.RaisePropertyChanged("Linhas")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSUtilizador
        Inherits WSSimpleUser
        
        ''' <summary>
        ''' The general flag is independent of the seven per-day flags that follow. Nothing here
        ''' combines them, so each is set and serialized on its own.
        ''' </summary>
        Private autorizaSaidaAlmocoField As Boolean
        
        ''' <summary>
        ''' This per-day flag and the six after it start False. They are written in their fixed
        ''' Order from 1 to 7, right after AutorizaSaidaAlmoco.
        ''' </summary>
        Private autorizaSaidaAlmocoSegField As Boolean
        
        Private autorizaSaidaAlmocoTerField As Boolean
        
        Private autorizaSaidaAlmocoQuaField As Boolean
        
        Private autorizaSaidaAlmocoQuiField As Boolean
        
        Private autorizaSaidaAlmocoSexField As Boolean
        
        Private autorizaSaidaAlmocoSabField As Boolean
        
        Private autorizaSaidaAlmocoDomField As Boolean
        
        ''' <summary>
        ''' Plain string, not checked or resolved against any account. Nothing when unset, in which
        ''' case the element is omitted.
        ''' </summary>
        Private windowsUserNameField As String
        
        ''' <summary>
        ''' Address text is held and sent exactly as given, with no trimming or format check.
        ''' </summary>
        Private moradaField As String
        
        ''' <summary>
        ''' CodigoPostal, CodigoPostalDesignacao and CodigoPostalExtencao are three separate
        ''' strings. None is built from or checked against the others.
        ''' </summary>
        Private codigoPostalField As String
        
        Private codigoPostalDesignacaoField As String
        
        Private codigoPostalExtencaoField As String
        
        Private codigoField As String
        
        ''' <summary>
        ''' CardNumber, SerialAsLong and CardSerial are three independent fields. Nothing here
        ''' converts between them, so the code that fills them must keep them consistent.
        ''' </summary>
        Private cardNumberField As Long
        
        Private serialAsLongField As Long
        
        ''' <summary>
        ''' Date field, always written. An unset value goes out as Date.MinValue, not as a missing
        ''' element.
        ''' </summary>
        Private dataIncricaoField As Date
        
        Private dataNascimentoField As Date
        
        ''' <summary>
        ''' Stored as given, without any format check.
        ''' </summary>
        Private emailField As String
        
        Private encEducacaoField As String
        
        Private horarioTurmaField As Boolean
        
        Private localidadeField As String
        
        Private nacionalidadeField As String
        
        Private naturalidadeField As String
        
        ''' <summary>
        ''' Held as text, so it is sent exactly as given, with no numeric parsing or check-digit
        ''' validation.
        ''' </summary>
        Private nContribuinteField As String
        
        ''' <summary>
        ''' Boolean, so it has only two states, and False is also the default. The XML cannot show
        ''' whether the value was ever set.
        ''' </summary>
        Private sexoField As Boolean
        
        Private telCasaField As String
        
        Private telemovelField As String
        
        Private telEmpregoField As String
        
        ''' <summary>
        ''' Nests a WSTurma, which in turn nests its year, cycle and regime. One user can therefore
        ''' carry several levels of child elements.
        ''' </summary>
        Private turmaField As WSTurma
        
        ''' <summary>
        ''' Nested object, omitted when Nothing, like the other reference-typed members here.
        ''' </summary>
        Private escalaoField As WSEscalao
        
        ''' <summary>
        ''' The user carries its own EstablecimentoID, and WSTurma carries another. They are
        ''' separate fields and are not kept equal by anything here.
        ''' </summary>
        Private establecimentoIDField As Long
        
        Private biField As String
        
        ''' <summary>
        ''' AcessoEscolar and the four Saida flags after it are independent Booleans. None of them
        ''' implies or clears another in these setters.
        ''' </summary>
        Private acessoEscolarField As Boolean
        
        Private saidaLivreField As Boolean
        
        Private saidaUltimoTempoField As Boolean
        
        Private saidaIntervalosField As Boolean
        
        Private saidaAcompanhadoField As Boolean
        
        ''' <summary>
        ''' Stored and serialized as the plain string given. No transformation happens in this
        ''' class.
        ''' </summary>
        Private pinField As String
        
        Private cardSerialField As String
        
        ''' <summary>
        ''' Like Pin, kept and written exactly as assigned, with no processing in the setter.
        ''' </summary>
        Private passworEncarregadoField As String
        
        ''' <summary>
        ''' Default False and always serialized. Nothing here updates it; it changes only when a
        ''' caller assigns it or a response sets it.
        ''' </summary>
        Private estaNaEscolaField As Boolean
        
        ''' <summary>
        ''' Saldo, SaldoManuais and SaldoSubsidiado are kept separately. No member adds them up, so
        ''' a caller wanting 5.00 plus 2.50 plus 0 must compute 7.50 itself.
        ''' </summary>
        Private saldoField As Decimal
        
        Private saldoManuaisField As Decimal
        
        Private saldoSubsidiadoField As Decimal
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property AutorizaSaidaAlmoco() As Boolean
            Get
                Return Me.autorizaSaidaAlmocoField
            End Get
            Set
                ' Assigning the general flag does not touch the per-day flags. Only
                ' "AutorizaSaidaAlmoco" is notified.
                Me.autorizaSaidaAlmocoField = value
                Me.RaisePropertyChanged("AutorizaSaidaAlmoco")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property AutorizaSaidaAlmocoSeg() As Boolean
            Get
                Return Me.autorizaSaidaAlmocoSegField
            End Get
            Set
                Me.autorizaSaidaAlmocoSegField = value
                Me.RaisePropertyChanged("AutorizaSaidaAlmocoSeg")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property AutorizaSaidaAlmocoTer() As Boolean
            Get
                Return Me.autorizaSaidaAlmocoTerField
            End Get
            Set
                Me.autorizaSaidaAlmocoTerField = value
                Me.RaisePropertyChanged("AutorizaSaidaAlmocoTer")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property AutorizaSaidaAlmocoQua() As Boolean
            Get
                Return Me.autorizaSaidaAlmocoQuaField
            End Get
            Set
                Me.autorizaSaidaAlmocoQuaField = value
                Me.RaisePropertyChanged("AutorizaSaidaAlmocoQua")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property AutorizaSaidaAlmocoQui() As Boolean
            Get
                Return Me.autorizaSaidaAlmocoQuiField
            End Get
            Set
                Me.autorizaSaidaAlmocoQuiField = value
                Me.RaisePropertyChanged("AutorizaSaidaAlmocoQui")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property AutorizaSaidaAlmocoSex() As Boolean
            Get
                Return Me.autorizaSaidaAlmocoSexField
            End Get
            Set
                Me.autorizaSaidaAlmocoSexField = value
                Me.RaisePropertyChanged("AutorizaSaidaAlmocoSex")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property AutorizaSaidaAlmocoSab() As Boolean
            Get
                Return Me.autorizaSaidaAlmocoSabField
            End Get
            Set
                Me.autorizaSaidaAlmocoSabField = value
                Me.RaisePropertyChanged("AutorizaSaidaAlmocoSab")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property AutorizaSaidaAlmocoDom() As Boolean
            Get
                Return Me.autorizaSaidaAlmocoDomField
            End Get
            Set
                Me.autorizaSaidaAlmocoDomField = value
                Me.RaisePropertyChanged("AutorizaSaidaAlmocoDom")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property WindowsUserName() As String
            Get
                Return Me.windowsUserNameField
            End Get
            Set
                Me.windowsUserNameField = value
                Me.RaisePropertyChanged("WindowsUserName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property Morada() As String
            Get
                Return Me.moradaField
            End Get
            Set
                Me.moradaField = value
                Me.RaisePropertyChanged("Morada")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property CodigoPostal() As String
            Get
                Return Me.codigoPostalField
            End Get
            Set
                Me.codigoPostalField = value
                Me.RaisePropertyChanged("CodigoPostal")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=11)>  _
        Public Property CodigoPostalDesignacao() As String
            Get
                Return Me.codigoPostalDesignacaoField
            End Get
            Set
                Me.codigoPostalDesignacaoField = value
                Me.RaisePropertyChanged("CodigoPostalDesignacao")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=12)>  _
        Public Property CodigoPostalExtencao() As String
            Get
                Return Me.codigoPostalExtencaoField
            End Get
            Set
                Me.codigoPostalExtencaoField = value
                Me.RaisePropertyChanged("CodigoPostalExtencao")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=13)>  _
        Public Property Codigo() As String
            Get
                Return Me.codigoField
            End Get
            Set
                Me.codigoField = value
                Me.RaisePropertyChanged("Codigo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=14)>  _
        Public Property CardNumber() As Long
            Get
                Return Me.cardNumberField
            End Get
            Set
                Me.cardNumberField = value
                Me.RaisePropertyChanged("CardNumber")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=15)>  _
        Public Property SerialAsLong() As Long
            Get
                Return Me.serialAsLongField
            End Get
            Set
                Me.serialAsLongField = value
                Me.RaisePropertyChanged("SerialAsLong")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=16)>  _
        Public Property DataIncricao() As Date
            Get
                Return Me.dataIncricaoField
            End Get
            Set
                Me.dataIncricaoField = value
                Me.RaisePropertyChanged("DataIncricao")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=17)>  _
        Public Property DataNascimento() As Date
            Get
                Return Me.dataNascimentoField
            End Get
            Set
                Me.dataNascimentoField = value
                Me.RaisePropertyChanged("DataNascimento")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=18)>  _
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
                Me.RaisePropertyChanged("Email")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=19)>  _
        Public Property EncEducacao() As String
            Get
                Return Me.encEducacaoField
            End Get
            Set
                Me.encEducacaoField = value
                Me.RaisePropertyChanged("EncEducacao")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=20)>  _
        Public Property HorarioTurma() As Boolean
            Get
                Return Me.horarioTurmaField
            End Get
            Set
                Me.horarioTurmaField = value
                Me.RaisePropertyChanged("HorarioTurma")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=21)>  _
        Public Property Localidade() As String
            Get
                Return Me.localidadeField
            End Get
            Set
                Me.localidadeField = value
                Me.RaisePropertyChanged("Localidade")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=22)>  _
        Public Property Nacionalidade() As String
            Get
                Return Me.nacionalidadeField
            End Get
            Set
                Me.nacionalidadeField = value
                Me.RaisePropertyChanged("Nacionalidade")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=23)>  _
        Public Property Naturalidade() As String
            Get
                Return Me.naturalidadeField
            End Get
            Set
                Me.naturalidadeField = value
                Me.RaisePropertyChanged("Naturalidade")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=24)>  _
        Public Property NContribuinte() As String
            Get
                Return Me.nContribuinteField
            End Get
            Set
                Me.nContribuinteField = value
                Me.RaisePropertyChanged("NContribuinte")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=25)>  _
        Public Property Sexo() As Boolean
            Get
                Return Me.sexoField
            End Get
            Set
                Me.sexoField = value
                Me.RaisePropertyChanged("Sexo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=26)>  _
        Public Property TelCasa() As String
            Get
                Return Me.telCasaField
            End Get
            Set
                Me.telCasaField = value
                Me.RaisePropertyChanged("TelCasa")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=27)>  _
        Public Property Telemovel() As String
            Get
                Return Me.telemovelField
            End Get
            Set
                Me.telemovelField = value
                Me.RaisePropertyChanged("Telemovel")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=28)>  _
        Public Property TelEmprego() As String
            Get
                Return Me.telEmpregoField
            End Get
            Set
                Me.telEmpregoField = value
                Me.RaisePropertyChanged("TelEmprego")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=29)>  _
        Public Property Turma() As WSTurma
            Get
                Return Me.turmaField
            End Get
            Set
                Me.turmaField = value
                Me.RaisePropertyChanged("Turma")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=30)>  _
        Public Property Escalao() As WSEscalao
            Get
                Return Me.escalaoField
            End Get
            Set
                Me.escalaoField = value
                Me.RaisePropertyChanged("Escalao")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=31)>  _
        Public Property EstablecimentoID() As Long
            Get
                Return Me.establecimentoIDField
            End Get
            Set
                Me.establecimentoIDField = value
                Me.RaisePropertyChanged("EstablecimentoID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=32)>  _
        Public Property BI() As String
            Get
                Return Me.biField
            End Get
            Set
                Me.biField = value
                Me.RaisePropertyChanged("BI")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=33)>  _
        Public Property AcessoEscolar() As Boolean
            Get
                Return Me.acessoEscolarField
            End Get
            Set
                Me.acessoEscolarField = value
                Me.RaisePropertyChanged("AcessoEscolar")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=34)>  _
        Public Property SaidaLivre() As Boolean
            Get
                Return Me.saidaLivreField
            End Get
            Set
                Me.saidaLivreField = value
                Me.RaisePropertyChanged("SaidaLivre")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=35)>  _
        Public Property SaidaUltimoTempo() As Boolean
            Get
                Return Me.saidaUltimoTempoField
            End Get
            Set
                Me.saidaUltimoTempoField = value
                Me.RaisePropertyChanged("SaidaUltimoTempo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=36)>  _
        Public Property SaidaIntervalos() As Boolean
            Get
                Return Me.saidaIntervalosField
            End Get
            Set
                Me.saidaIntervalosField = value
                Me.RaisePropertyChanged("SaidaIntervalos")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=37)>  _
        Public Property SaidaAcompanhado() As Boolean
            Get
                Return Me.saidaAcompanhadoField
            End Get
            Set
                Me.saidaAcompanhadoField = value
                Me.RaisePropertyChanged("SaidaAcompanhado")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=38)>  _
        Public Property Pin() As String
            Get
                Return Me.pinField
            End Get
            Set
                Me.pinField = value
                Me.RaisePropertyChanged("Pin")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=39)>  _
        Public Property CardSerial() As String
            Get
                Return Me.cardSerialField
            End Get
            Set
                Me.cardSerialField = value
                Me.RaisePropertyChanged("CardSerial")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=40)>  _
        Public Property PassworEncarregado() As String
            Get
                Return Me.passworEncarregadoField
            End Get
            Set
                Me.passworEncarregadoField = value
                Me.RaisePropertyChanged("PassworEncarregado")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=41)>  _
        Public Property EstaNaEscola() As Boolean
            Get
                Return Me.estaNaEscolaField
            End Get
            Set
                Me.estaNaEscolaField = value
                Me.RaisePropertyChanged("EstaNaEscola")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=42)>  _
        Public Property Saldo() As Decimal
            Get
                Return Me.saldoField
            End Get
            Set
                ' Any Decimal is accepted, including negative balances. The setter neither checks
                ' a range nor rounds the value.
                Me.saldoField = value
                Me.RaisePropertyChanged("Saldo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=43)>  _
        Public Property SaldoManuais() As Decimal
            Get
                Return Me.saldoManuaisField
            End Get
            Set
                Me.saldoManuaisField = value
                Me.RaisePropertyChanged("SaldoManuais")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=44)>  _
        Public Property SaldoSubsidiado() As Decimal
            Get
                Return Me.saldoSubsidiadoField
            End Get
            Set
                Me.saldoSubsidiadoField = value
                Me.RaisePropertyChanged("SaldoSubsidiado")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSTurma
        Inherits UpdatableEntityOfTurma
        
        ''' <summary>
        ''' The class's own establishment id, Order 0. It is written after any elements inherited
        ''' from UpdatableEntityOfTurma.
        ''' </summary>
        Private establecimentoIDField As Long
        
        Private nomeField As String
        
        ''' <summary>
        ''' Year, cycle and regime are nested objects, each omitted from the XML when Nothing, so a
        ''' class can be sent with only some of them.
        ''' </summary>
        Private anoField As WSAno
        
        Private cicloField As WSCiclo
        
        ''' <summary>
        ''' WSRegimeEnsino declares its own ID, while WSAno gets its ID from UpdatableEntityOfAno.
        ''' Both still appear as an ID element inside Regime and Ano.
        ''' </summary>
        Private regimeField As WSRegimeEnsino
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property EstablecimentoID() As Long
            Get
                Return Me.establecimentoIDField
            End Get
            Set
                Me.establecimentoIDField = value
                Me.RaisePropertyChanged("EstablecimentoID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                ' Changing the class name notifies "Nome" on the class only. A WSUtilizador
                ' holding this class receives no notification for Turma.
                Me.nomeField = value
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Ano() As WSAno
            Get
                Return Me.anoField
            End Get
            Set
                Me.anoField = value
                Me.RaisePropertyChanged("Ano")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Ciclo() As WSCiclo
            Get
                Return Me.cicloField
            End Get
            Set
                Me.cicloField = value
                Me.RaisePropertyChanged("Ciclo")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property Regime() As WSRegimeEnsino
            Get
                Return Me.regimeField
            End Get
            Set
                Me.regimeField = value
                Me.RaisePropertyChanged("Regime")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSAno
        Inherits UpdatableEntityOfAno
        
        ''' <summary>
        ''' The only member WSAno declares. The inherited ID (Order 0) and ExternalID (Order 1) from
        ''' UpdatableEntityOfAno are written first, so a year serializes as ID, ExternalID, then
        ''' Nome.
        ''' </summary>
        Private nomeField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                ' Notifies "Nome" on the year. The base class raises its own "ID" and "ExternalID"
                ' through the same inherited method.
                Me.nomeField = value
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSAno)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class UpdatableEntityOfAno
        Inherits EntityWrapperOfAno
        
        ''' <summary>
        ''' Numeric id shared by every UpdatableEntityOfAno, including WSAno. It is 0 until set and
        ''' is always written.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' Kept beside the numeric ID as a separate string. Nothing links the two or fills one from
        ''' the other.
        ''' </summary>
        Private externalIDField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                ' Declared on the base, so WSAno inherits this setter and its "ID" literal
                ' unchanged.
                Me.idField = value
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ExternalID() As String
            Get
                Return Me.externalIDField
            End Get
            Set
                Me.externalIDField = value
                Me.RaisePropertyChanged("ExternalID")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfAno)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSAno)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfAno
        Inherits WSBase
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSRegimeEnsino
        Inherits EntityWrapperOfRegimeEnsino
        
        ''' <summary>
        ''' EntityWrapperOfRegimeEnsino adds no members, so ID and Nome declared here are this
        ''' class's own elements, in that order, after anything inherited.
        ''' </summary>
        Private idField As Long
        
        Private nomeField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                ' Stores the name, then notifies "Nome", following the same order as every setter
                ' in this file.
                Me.nomeField = value
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSRegimeEnsino)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfRegimeEnsino
        Inherits WSBase
    End Class
End Namespace
