' Declares XML-serializable data types for the Sige3ws36 service, each holding plain values in
' private fields behind properties. Each concrete WS class sits on a chain WSBase →
' EntityWrapperOf… → (for Sala, Armazem, Periodo and Produto) UpdatableEntityOf… → WS…. The empty
' EntityWrapperOf classes carry XmlInclude attributes so XmlSerializer recognises the derived
' types when a value typed as the base is read or written. Every setter stores the value and then
' calls the inherited RaisePropertyChanged with the property's name, so all state lives in the
' fields and no call order is required. XmlElement Order fixes the element sequence within each
' class, and XmlSerializer writes inherited elements before a class's own.
Option Strict On
Option Explicit On

Imports System
Imports System.ServiceModel


Namespace Sige3ws36
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSAcessoSala
        Inherits EntityWrapperOfAcessoSala
        
        ''' <summary>
        ''' Date is a value type, so a WSAcessoSala whose Data was never assigned holds
        ''' Date.MinValue (midnight, 1 January of year 1). XmlSerializer writes value-type elements
        ''' whether or not they were assigned, so that minimum date goes out in the XML.
        ''' </summary>
        Private dataField As Date
        
        ''' <summary>
        ''' UtilizadorID is numeric and defaults to 0, which is always written. UtilizadorExternalID
        ''' is a String that defaults to Nothing, and its element is then omitted. So an object with
        ''' neither set serializes UtilizadorID as 0 and has no UtilizadorExternalID element at all.
        ''' </summary>
        Private utilizadorIDField As Long
        
        Private utilizadorExternalIDField As String
        
        ''' <summary>
        ''' An unassigned Valido is False and is written as false, so the XML cannot tell "never
        ''' set" apart from an explicit False.
        ''' </summary>
        Private validoField As Boolean
        
        Private idField As Long
        
        Private localField As String
        
        Private localIDField As Long
        
        Private motivoField As String
        
        ''' <summary>
        ''' Once any public member of a class carries an XmlElement Order, XmlSerializer requires
        ''' all of them to have one. A property added to this class therefore needs an XmlElement
        ''' with the next free Order (8 here), or building the serializer fails.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Data() As Date
            Get
                Return Me.dataField
            End Get
            Set
                ' The field is written before RaisePropertyChanged runs, so code reacting to that
                ' call reads the new value through the getter.
                Me.dataField = value
                ' There is no comparison with the old value, so assigning the same date twice
                ' still makes the call both times.
                Me.RaisePropertyChanged("Data")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property UtilizadorID() As Long
            Get
                Return Me.utilizadorIDField
            End Get
            Set
                Me.utilizadorIDField = value
                ' The name is a plain string literal that the compiler does not check against the
                ' property. Renaming UtilizadorID without editing this text leaves the call naming
                ' a property that no longer exists.
                Me.RaisePropertyChanged("UtilizadorID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property UtilizadorExternalID() As String
            Get
                Return Me.utilizadorExternalIDField
            End Get
            Set
                ' Any string is accepted, including Nothing and the empty string, and they
                ' serialize differently: Nothing drops the element, while "" produces an empty
                ' UtilizadorExternalID element.
                Me.utilizadorExternalIDField = value
                Me.RaisePropertyChanged("UtilizadorExternalID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Valido() As Boolean
            Get
                Return Me.validoField
            End Get
            Set
                Me.validoField = value
                Me.RaisePropertyChanged("Valido")
            End Set
        End Property
        
        ''' <summary>
        ''' ID is fifth (Order 4) in this class, after the user fields, whereas the
        ''' UpdatableEntityOf classes below put ID at Order 0. Changing these numbers changes the
        ''' element order that XmlSerializer writes.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
        
        ''' <summary>
        ''' Local (text) and LocalID (number) are separate fields, and neither setter touches the
        ''' other, so keeping them describing the same place is up to the caller.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property Local() As String
            Get
                Return Me.localField
            End Get
            Set
                Me.localField = value
                Me.RaisePropertyChanged("Local")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property LocalID() As Long
            Get
                Return Me.localIDField
            End Get
            Set
                Me.localIDField = value
                Me.RaisePropertyChanged("LocalID")
            End Set
        End Property
        
        ''' <summary>
        ''' Motivo is the last element of WSAcessoSala at Order 7. An element appended after it
        ''' would take Order 8.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property Motivo() As String
            Get
                Return Me.motivoField
            End Get
            Set
                Me.motivoField = value
                Me.RaisePropertyChanged("Motivo")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Declares no members; it is the level between WSBase and WSRefeitorio. Through XmlInclude it
    ''' lets XmlSerializer accept a WSRefeitorio wherever this type is declared, writing an xsi:type
    ''' attribute that names the derived class.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSRefeitorio)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfRefeitorio
        Inherits WSBase
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSRefeitorio
        Inherits EntityWrapperOfRefeitorio
        
        ''' <summary>
        ''' No XmlElement here sets an ElementName, so the property names themselves become the XML
        ''' element names; renaming Nome or ID renames the element on the wire.
        ''' </summary>
        Private nomeField As String
        
        Private idField As Long
        
        ''' <summary>
        ''' In WSRefeitorio, Nome comes before ID. WSPosto below uses the reverse order, because
        ''' each class keeps its own sequence, so Order values must not be copied blindly between
        ''' classes.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                ' The ID setter takes any Long, including 0 and negative values; nothing here
                ' checks it.
                Me.idField = value
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Same role as EntityWrapperOfRefeitorio: it has no members and registers WSPosto through
    ''' XmlInclude so the serializer knows the derived type.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSPosto)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfPosto
        Inherits WSBase
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSPosto
        Inherits EntityWrapperOfPosto
        
        Private idField As Long
        
        ''' <summary>
        ''' The element name follows the property name exactly, so the spelling EstablecimentoID is
        ''' part of the XML format. WSArmazem further down uses RefEstabelecimento for its own Long,
        ''' and the two names are not interchangeable.
        ''' </summary>
        Private establecimentoIDField As Long
        
        Private nomeField As String
        
        ''' <summary>
        ''' In WSPosto, ID comes first (Order 0), then EstablecimentoID and Nome.
        ''' </summary>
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
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property EstablecimentoID() As Long
            Get
                Return Me.establecimentoIDField
            End Get
            Set
                Me.establecimentoIDField = value
                Me.RaisePropertyChanged("EstablecimentoID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                ' A Nothing name drops the Nome element from the XML; an empty string keeps it as
                ' an empty element.
                Me.nomeField = value
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Empty wrapper whose only job is the XmlInclude for WSCartao, letting a WSCartao travel where
    ''' EntityWrapperOfCartao is declared.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSCartao)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfCartao
        Inherits WSBase
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSCartao
        Inherits EntityWrapperOfCartao
        
        Private establecimentoIDField As Long
        
        ''' <summary>
        ''' ExternalID is free text with no relation to CardNumber or Serial enforced here; each of
        ''' the three fields is set and serialized on its own.
        ''' </summary>
        Private externalIDField As String
        
        ''' <summary>
        ''' An unset DataRegisto is Date.MinValue and is still written, like every Date field in
        ''' this file.
        ''' </summary>
        Private dataRegistoField As Date
        
        Private serialField As String
        
        ''' <summary>
        ''' CardNumber is a Long while Serial is a String. A value such as "007" keeps its leading
        ''' zeros only in Serial; stored as a Long it becomes 7.
        ''' </summary>
        Private cardNumberField As Long
        
        ''' <summary>
        ''' EstablecimentoID is Order 0, so it is the first element of WSCartao after any elements
        ''' WSBase contributes.
        ''' </summary>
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
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property DataRegisto() As Date
            Get
                Return Me.dataRegistoField
            End Get
            Set
                Me.dataRegistoField = value
                Me.RaisePropertyChanged("DataRegisto")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Serial() As String
            Get
                Return Me.serialField
            End Get
            Set
                Me.serialField = value
                Me.RaisePropertyChanged("Serial")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property CardNumber() As Long
            Get
                Return Me.cardNumberField
            End Get
            Set
                ' There is no range check, so negative card numbers are accepted and serialized as
                ' given.
                Me.cardNumberField = value
                Me.RaisePropertyChanged("CardNumber")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Both levels below this class are listed: UpdatableEntityOfSala and WSSala. Either may appear
    ''' in XML where EntityWrapperOfSala is declared, identified by xsi:type.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfSala)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSSala)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfSala
        Inherits WSBase
    End Class
    
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSSala)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class UpdatableEntityOfSala
        Inherits EntityWrapperOfSala
        
        ''' <summary>
        ''' ID and ExternalID live at this middle level, and WSSala inherits them. They are declared
        ''' again in each UpdatableEntityOf class (Sala, Armazem, Periodo, Produto), so a change to
        ''' how they behave must be made in all four.
        ''' </summary>
        Private idField As Long
        
        Private externalIDField As String
        
        ''' <summary>
        ''' For a WSSala, XmlSerializer writes this level's elements before the derived ones. The
        ''' full sequence is ID, ExternalID, Nome, Sala, following any WSBase elements.
        ''' </summary>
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
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ExternalID() As String
            Get
                Return Me.externalIDField
            End Get
            Set
                ' A Nothing ExternalID removes the element from the XML, while ID is always
                ' written; a record with only ID = 5 therefore serializes with no ExternalID
                ' element.
                Me.externalIDField = value
                Me.RaisePropertyChanged("ExternalID")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSSala
        Inherits UpdatableEntityOfSala
        
        ''' <summary>
        ''' WSSala adds two strings, Nome and Sala. The Sala property has the same name as the
        ''' class's own suffix but is just another text field.
        ''' </summary>
        Private nomeField As String
        
        Private salaField As String
        
        ''' <summary>
        ''' Order starts again at 0 here even though the base class already used 0 and 1.
        ''' XmlSerializer numbers each class level on its own, so the inherited ID and ExternalID do
        ''' not clash with Nome and Sala.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Sala() As String
            Get
                Return Me.salaField
            End Get
            Set
                ' Setting Sala raises a notification for "Sala" only; Nome and the inherited
                ' fields are untouched.
                Me.salaField = value
                Me.RaisePropertyChanged("Sala")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Like EntityWrapperOfSala, it registers both the UpdatableEntityOfArmazem and WSArmazem
    ''' levels, so either can stand in for this type during serialization.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfArmazem)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSArmazem)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfArmazem
        Inherits WSBase
    End Class
    
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSArmazem)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class UpdatableEntityOfArmazem
        Inherits EntityWrapperOfArmazem
        
        ''' <summary>
        ''' Same shape as UpdatableEntityOfSala, with ID at Order 0 and ExternalID at Order 1. The
        ''' two classes share no code, so an edit to one does not reach the other.
        ''' </summary>
        Private idField As Long
        
        Private externalIDField As String
        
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSArmazem
        Inherits UpdatableEntityOfArmazem
        
        Private nomeField As String
        
        ''' <summary>
        ''' RefEstabelecimento is a Long, defaults to 0 and is always written, so an unset value
        ''' cannot be told apart from a real 0.
        ''' </summary>
        Private refEstabelecimentoField As Long
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1 within WSArmazem places this element after Nome. The inherited ID and ExternalID
        ''' come before both, giving ID, ExternalID, Nome, RefEstabelecimento.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property RefEstabelecimento() As Long
            Get
                Return Me.refEstabelecimentoField
            End Get
            Set
                Me.refEstabelecimentoField = value
                Me.RaisePropertyChanged("RefEstabelecimento")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The wrapper's name ends in RefeicaoInfo while its only registered derived type is WSEmenta.
    ''' With no TypeName on XmlType, each class is named in the XML by its own class name.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSEmenta)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfRefeicaoInfo
        Inherits WSBase
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSEmenta
        Inherits EntityWrapperOfRefeicaoInfo
        
        ''' <summary>
        ''' WSEmenta has four free-text fields: Prato, Sobremesa, Sopa and Titulo. Each may be
        ''' Nothing, and then its element is omitted.
        ''' </summary>
        Private pratoField As String
        
        Private sobremesaField As String
        
        Private sopaField As String
        
        Private tituloField As String
        
        ''' <summary>
        ''' Dia is a full Date, so any time part assigned with it is kept and written too, not only
        ''' the calendar day.
        ''' </summary>
        Private diaField As Date
        
        Private produtoExternalIDField As String
        
        ''' <summary>
        ''' Nothing here keeps PeriodoExternalID and PeriodoID consistent; each is assigned and
        ''' serialized independently.
        ''' </summary>
        Private periodoExternalIDField As String
        
        ''' <summary>
        ''' PeriodoID is Integer, while UpdatableEntityOfPeriodo.ID is Long. Under Option Strict On,
        ''' assigning a Long period ID here needs an explicit CInt, which throws OverflowException
        ''' for a value such as 3000000000 that exceeds the Integer range.
        ''' </summary>
        Private periodoIDField As Integer
        
        ''' <summary>
        ''' RefeitorioID is a Long, matching the Long ID of WSRefeitorio, so it takes that value
        ''' without conversion.
        ''' </summary>
        Private refeitorioIDField As Long
        
        Private mISIField As Integer
        
        ''' <summary>
        ''' Prato is Order 0, and the ten WSEmenta elements follow in the numeric order 0 to 9
        ''' regardless of how the fields are declared.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Prato() As String
            Get
                Return Me.pratoField
            End Get
            Set
                Me.pratoField = value
                Me.RaisePropertyChanged("Prato")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Sobremesa() As String
            Get
                Return Me.sobremesaField
            End Get
            Set
                Me.sobremesaField = value
                Me.RaisePropertyChanged("Sobremesa")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Sopa() As String
            Get
                Return Me.sopaField
            End Get
            Set
                Me.sopaField = value
                Me.RaisePropertyChanged("Sopa")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Titulo() As String
            Get
                Return Me.tituloField
            End Get
            Set
                Me.tituloField = value
                Me.RaisePropertyChanged("Titulo")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property Dia() As Date
            Get
                Return Me.diaField
            End Get
            Set
                Me.diaField = value
                Me.RaisePropertyChanged("Dia")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property ProdutoExternalID() As String
            Get
                Return Me.produtoExternalIDField
            End Get
            Set
                Me.produtoExternalIDField = value
                Me.RaisePropertyChanged("ProdutoExternalID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property PeriodoExternalID() As String
            Get
                Return Me.periodoExternalIDField
            End Get
            Set
                Me.periodoExternalIDField = value
                Me.RaisePropertyChanged("PeriodoExternalID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property PeriodoID() As Integer
            Get
                Return Me.periodoIDField
            End Get
            Set
                Me.periodoIDField = value
                Me.RaisePropertyChanged("PeriodoID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property RefeitorioID() As Long
            Get
                Return Me.refeitorioIDField
            End Get
            Set
                Me.refeitorioIDField = value
                Me.RaisePropertyChanged("RefeitorioID")
            End Set
        End Property
        
        ''' <summary>
        ''' MISI is Order 9, the last WSEmenta element, so a new element here would take Order 10.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property MISI() As Integer
            Get
                Return Me.mISIField
            End Get
            Set
                Me.mISIField = value
                Me.RaisePropertyChanged("MISI")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The XmlInclude attributes are listed with WSPeriodo first, but their order has no effect;
    ''' both derived levels become known to the serializer.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSPeriodo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfPeriodo)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfPeriodo
        Inherits WSBase
    End Class
    
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSPeriodo)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class UpdatableEntityOfPeriodo
        Inherits EntityWrapperOfPeriodo
        
        ''' <summary>
        ''' ID defaults to 0 and is always written; ExternalID defaults to Nothing and is omitted
        ''' until set.
        ''' </summary>
        Private idField As Long
        
        Private externalIDField As String
        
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSPeriodo
        Inherits UpdatableEntityOfPeriodo
        
        Private nomeField As String
        
        ''' <summary>
        ''' HoraInicio and HoraFim are full Date values, so a period of 12:00 to 14:30 also carries
        ''' a date part in the XML. Nothing checks that HoraFim is later than HoraInicio.
        ''' </summary>
        Private horaInicioField As Date
        
        Private horaFimField As Date
        
        ''' <summary>
        ''' Nome is Order 0 here, but on the wire it follows the inherited ID and ExternalID, giving
        ''' ID, ExternalID, Nome, HoraInicio, HoraFim.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property HoraInicio() As Date
            Get
                Return Me.horaInicioField
            End Get
            Set
                Me.horaInicioField = value
                Me.RaisePropertyChanged("HoraInicio")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property HoraFim() As Date
            Get
                Return Me.horaFimField
            End Get
            Set
                Me.horaFimField = value
                Me.RaisePropertyChanged("HoraFim")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Empty wrapper that exists to register WSTotaisExternalID with the serializer through
    ''' XmlInclude.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSTotaisExternalID)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfTotaisExternalID
        Inherits WSBase
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSTotaisExternalID
        Inherits EntityWrapperOfTotaisExternalID
        
        ''' <summary>
        ''' ComExternalID and SemExternalID are independent Integers. The class derives nothing from
        ''' them, such as a sum, and does not check that either is non-negative.
        ''' </summary>
        Private comExternalIDField As Integer
        
        Private semExternalIDField As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ComExternalID() As Integer
            Get
                Return Me.comExternalIDField
            End Get
            Set
                Me.comExternalIDField = value
                Me.RaisePropertyChanged("ComExternalID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property SemExternalID() As Integer
            Get
                Return Me.semExternalIDField
            End Get
            Set
                Me.semExternalIDField = value
                Me.RaisePropertyChanged("SemExternalID")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Registers WSProdutoIO through XmlInclude so a WSProdutoIO can appear where
    ''' EntityWrapperOfProdutoIO is declared.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSProdutoIO)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfProdutoIO
        Inherits WSBase
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSProdutoIO
        Inherits EntityWrapperOfProdutoIO
        
        ''' <summary>
        ''' Quant is a Double, so fractional quantities such as 2.5 fit, but values like 0.1 are
        ''' stored only approximately. PrecoUnitario, a Decimal, holds 0.1 exactly.
        ''' </summary>
        Private quantField As Double
        
        ''' <summary>
        ''' An unassigned Tipo holds the enum's zero value, and that is what the serializer writes.
        ''' </summary>
        Private tipoField As ProdutoIOTipo
        
        ''' <summary>
        ''' Descricao is optional text; as Nothing it is left out of the XML.
        ''' </summary>
        Private descricaoField As String
        
        Private dataField As Date
        
        Private produtoIDField As Long
        
        ''' <summary>
        ''' Decimal keeps prices in base-10 form, so 19.99 round-trips without the binary rounding a
        ''' Double would introduce.
        ''' </summary>
        Private precoUnitarioField As Decimal
        
        Private armazemIDField As Long
        
        ''' <summary>
        ''' Quant comes first (Order 0) and ArmazemID last (Order 6). The declaration order of the
        ''' fields does not decide element order; these numbers do.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Quant() As Double
            Get
                Return Me.quantField
            End Get
            Set
                Me.quantField = value
                Me.RaisePropertyChanged("Quant")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Tipo() As ProdutoIOTipo
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
                Me.RaisePropertyChanged("Tipo")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Descricao() As String
            Get
                Return Me.descricaoField
            End Get
            Set
                Me.descricaoField = value
                Me.RaisePropertyChanged("Descricao")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Data() As Date
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
                Me.RaisePropertyChanged("Data")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property ProdutoID() As Long
            Get
                Return Me.produtoIDField
            End Get
            Set
                Me.produtoIDField = value
                Me.RaisePropertyChanged("ProdutoID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property PrecoUnitario() As Decimal
            Get
                Return Me.precoUnitarioField
            End Get
            Set
                Me.precoUnitarioField = value
                Me.RaisePropertyChanged("PrecoUnitario")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property ArmazemID() As Long
            Get
                Return Me.armazemIDField
            End Get
            Set
                Me.armazemIDField = value
                ' Setting ArmazemID only stores the number; it does not look up or check any
                ' warehouse object.
                Me.RaisePropertyChanged("ArmazemID")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Registers WSProdutoGrupo through XmlInclude; it declares nothing else.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSProdutoGrupo)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfProdutoGrupo
        Inherits WSBase
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSProdutoGrupo
        Inherits EntityWrapperOfProdutoGrupo
        
        Private nomeField As String
        
        Private idField As Long
        
        ''' <summary>
        ''' Nome precedes ID in WSProdutoGrupo, the same order as in WSRefeitorio, WSSectorIRS and
        ''' WSFamilia.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Registers WSSectorIRS for the serializer. WSSectorIRS is also used directly as the type of
    ''' WSFamilia.SectorIRS.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSSectorIRS)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfSectorIRS
        Inherits WSBase
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSSectorIRS
        Inherits EntityWrapperOfSectorIRS
        
        Private nomeField As String
        
        Private idField As Long
        
        ''' <summary>
        ''' A WSSectorIRS serializes as a Nome element followed by an ID element, both inside
        ''' whatever element contains the object.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
    End Class
    
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSFamilia)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfFamilia
        Inherits WSBase
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class WSFamilia
        Inherits EntityWrapperOfFamilia
        
        Private nomeField As String
        
        ''' <summary>
        ''' Holds a reference to a whole WSSectorIRS object, not just its ID. When it is Nothing,
        ''' the SectorIRS element is omitted; otherwise it is written as a nested element containing
        ''' that sector's Nome and ID.
        ''' </summary>
        Private sectorIRSField As WSSectorIRS
        
        Private idField As Long
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Nome() As String
            Get
                Return Me.nomeField
            End Get
            Set
                Me.nomeField = value
                Me.RaisePropertyChanged("Nome")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property SectorIRS() As WSSectorIRS
            Get
                Return Me.sectorIRSField
            End Get
            Set
                ' Only replacing the reference calls this object's RaisePropertyChanged; changing
                ' Nome on the referenced sector goes through that sector's own setter and does not
                ' raise "SectorIRS" here.
                Me.sectorIRSField = value
                Me.RaisePropertyChanged("SectorIRS")
            End Set
        End Property
        
        ''' <summary>
        ''' ID is Order 2, after the nested SectorIRS, so a WSFamilia serializes as Nome, SectorIRS,
        ''' ID.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Lists both UpdatableEntityOfProduto and WSProduto, so either can be carried where
    ''' EntityWrapperOfProduto is declared.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(UpdatableEntityOfProduto)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(WSProduto)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class EntityWrapperOfProduto
        Inherits WSBase
    End Class
    
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(WSProduto)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class UpdatableEntityOfProduto
        Inherits EntityWrapperOfProduto
        
        ''' <summary>
        ''' Same ID and ExternalID pair as the other UpdatableEntityOf classes; it is declared
        ''' separately, so edits here do not affect Sala, Armazem or Periodo.
        ''' </summary>
        Private idField As Long
        
        Private externalIDField As String
        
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
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ExternalID() As String
            Get
                Return Me.externalIDField
            End Get
            Set
                ' Assigning ExternalID does not change ID; the two identifiers are stored and
                ' serialized independently.
                Me.externalIDField = value
                Me.RaisePropertyChanged("ExternalID")
            End Set
        End Property
    End Class
    
End Namespace
