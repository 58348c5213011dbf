' Declares the XML-serializable record classes and SOAP message contracts for a web service client
' that exchanges entity records and photo bytes. Each record type follows the same three-level
' chain. An empty EntityWrapperOfX derives from WSBase. UpdatableEntityOfX derives from that
' wrapper and adds ID and ExternalID. A WSX class derives from UpdatableEntityOfX and adds its own
' fields. Every property setter stores its backing field and then calls the inherited
' RaisePropertyChanged with the property's name. The request/response classes pair up per
' operation, and each wraps its members in one element named after the operation in the service's
' namespace.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace Sige3ws36
    
    ''' <summary>
    ''' XmlInclude names WSTurma so XmlSerializer accepts a WSTurma instance wherever this type is
    ''' declared, writing it with an xsi:type marker. Without the include, serializing such an
    ''' instance through this type would fail. This class adds ID and ExternalID, and XmlSerializer
    ''' writes base-class elements before derived ones, so WSTurma's members follow these two in the
    ''' XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.WSTurma))>  _
    Public Class UpdatableEntityOfTurma
        Inherits BriteRix.Sige3ws36.EntityWrapperOfTurma
        
        ''' <summary>
        ''' Holds 0 until the setter runs or a deserialized value arrives, so callers cannot tell an
        ''' unset ID from an ID of 0 by this field alone.
        ''' </summary>
        Private idField As Long
        
        ''' <summary>
        ''' Stays Nothing until assigned, independent of ID, so a record may carry either
        ''' identifier, both or neither.
        ''' </summary>
        Private externalIDField As String
        
        ''' <summary>
        ''' Order:=0 places ID first among this class's own elements. XmlSerializer rejects a type
        ''' where some serialized members have an explicit Order and others do not, so any member
        ''' added here also needs an Order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ID() As Long
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                ' The literal is passed unchanged to the inherited RaisePropertyChanged. If the
                ' property is renamed, this string must be edited to match, or listeners receive a
                ' name that no longer exists.
                Me.RaisePropertyChanged("ID")
            End Set
        End Property
        
        ''' <summary>
        ''' With no ElementName given, the XML element is named after the property itself, so
        ''' renaming the property changes what is sent and expected on the wire.
        ''' </summary>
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
    
    ''' <summary>
    ''' Declares no members of its own and only forms a level in the hierarchy. Both descendants are
    ''' listed because XmlSerializer only recognizes derived types declared through XmlInclude on
    ''' the declared type, including the grandchild WSTurma.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.UpdatableEntityOfTurma)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.WSTurma))>  _
    Public Class EntityWrapperOfTurma
        Inherits BriteRix.Sige3ws36.WSBase
        
    End Class
    
    ''' <summary>
    ''' Through its base chain this type serializes ID and ExternalID first, then Processo, Nome and
    ''' Grupos in that order. The XmlInclude on WSUtilizador lets that type be accepted where
    ''' WSSimpleUser is the declared type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.WSUtilizador))>  _
    Public Class WSSimpleUser
        Inherits BriteRix.Sige3ws36.UpdatableEntityOfUtilizador
        
        ''' <summary>
        ''' A Long that defaults to 0, so an unset value and an explicit 0 look the same to callers.
        ''' </summary>
        Private processoField As Long
        
        Private nomeField As String
        
        ''' <summary>
        ''' Nothing until an array is assigned, so readers of Grupos must allow for a missing array
        ''' as well as an empty one.
        ''' </summary>
        Private gruposField() As BriteRix.Sige3ws36.WSUtilizadorGrupo
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Processo() As Long
            Get
                Return Me.processoField
            End Get
            Set
                Me.processoField = value
                Me.RaisePropertyChanged("Processo")
            End Set
        End Property
        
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
        
        ''' <summary>
        ''' XmlArray writes a Grupos wrapper element with one child element per array item.
        ''' Replacing an element inside the existing array bypasses this setter, so
        ''' RaisePropertyChanged("Grupos") fires only when a whole array is assigned.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=2)>  _
        Public Property Grupos() As BriteRix.Sige3ws36.WSUtilizadorGrupo()
            Get
                Return Me.gruposField
            End Get
            Set
                Me.gruposField = value
                Me.RaisePropertyChanged("Grupos")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries no XmlInclude, so the serializer knows no subtypes of this class, and an instance of
    ''' a further derived class placed here would not serialize.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSUtilizadorGrupo
        Inherits BriteRix.Sige3ws36.UpdatableEntityOfUtilizadorGrupo
        
        Private nomeField As String
        
        ''' <summary>
        ''' Defaults to the enum's zero value until set. XmlSerializer writes an enum as its member
        ''' name, so a value with no named member cannot be written as text.
        ''' </summary>
        Private tipoField As UtilizadorGrupoTipos
        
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
        Public Property Tipo() As UtilizadorGrupoTipos
            Get
                Return Me.tipoField
            End Get
            Set
                Me.tipoField = value
                Me.RaisePropertyChanged("Tipo")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Mirrors UpdatableEntityOfTurma for user groups: it adds ID and ExternalID and names
    ''' WSUtilizadorGrupo as the one derived type the serializer may meet here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.WSUtilizadorGrupo))>  _
    Public Class UpdatableEntityOfUtilizadorGrupo
        Inherits BriteRix.Sige3ws36.EntityWrapperOfUtilizadorGrupo
        
        Private idField As Long
        
        Private externalIDField As String
        
        ''' <summary>
        ''' Numbering restarts at 0 in every class, because Order only ranks elements within the
        ''' class that declares them.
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
                Me.externalIDField = value
                Me.RaisePropertyChanged("ExternalID")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Lists both the direct child and the grandchild, so either can stand in for this declared
    ''' type during serialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.UpdatableEntityOfUtilizadorGrupo)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.WSUtilizadorGrupo))>  _
    Public Class EntityWrapperOfUtilizadorGrupo
        Inherits BriteRix.Sige3ws36.WSBase
        
    End Class
    
    ''' <summary>
    ''' Names WSSimpleUser and WSUtilizador as its accepted derived types, giving the user chain one
    ''' more level than the other entity chains.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.WSSimpleUser)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.WSUtilizador))>  _
    Public Class UpdatableEntityOfUtilizador
        Inherits BriteRix.Sige3ws36.EntityWrapperOfUtilizador
        
        Private idField As Long
        
        Private externalIDField As String
        
        ''' <summary>
        ''' These two elements come ahead of WSSimpleUser's Processo, Nome and Grupos in any user
        ''' instance.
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
                Me.externalIDField = value
                Me.RaisePropertyChanged("ExternalID")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Lists three derived types because the user hierarchy has three levels below it. A new user
    ''' subtype would have to be added here too, or serializing it through this declared type would
    ''' fail.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.UpdatableEntityOfUtilizador)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.WSUtilizador)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.WSSimpleUser))>  _
    Public Class EntityWrapperOfUtilizador
        Inherits BriteRix.Sige3ws36.WSBase
        
    End Class
    
    ''' <summary>
    ''' Another member-less level, here for the timetable chain, listing WSHorario and
    ''' UpdatableEntityOfHorario.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.WSHorario)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.UpdatableEntityOfHorario))>  _
    Public Class EntityWrapperOfHorario
        Inherits BriteRix.Sige3ws36.WSBase
        
    End Class
    
    ''' <summary>
    ''' Supplies ID and ExternalID to WSHorario through the same pattern used for the other
    ''' entities.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.WSHorario))>  _
    Public Class UpdatableEntityOfHorario
        Inherits BriteRix.Sige3ws36.EntityWrapperOfHorario
        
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
    
    ''' <summary>
    ''' The richest record here: it holds three nested records (Disciplina, Utilizador, Turma), a
    ''' weekday, a start and end Date, and a Boolean flag. XmlSerializer writes the nested records
    ''' inline as full child elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class WSHorario
        Inherits BriteRix.Sige3ws36.UpdatableEntityOfHorario
        
        ''' <summary>
        ''' Nothing until assigned. When set, the whole WSDisciplina, including its own ID and
        ''' ExternalID, is written inside this element.
        ''' </summary>
        Private disciplinaField As BriteRix.Sige3ws36.WSDisciplina
        
        ''' <summary>
        ''' The element name on the wire follows the property name DiaDaSemanda as spelled, so
        ''' correcting the spelling would break exchange with the service.
        ''' </summary>
        Private diaDaSemandaField As DiasSemana
        
        ''' <summary>
        ''' A full Date value that includes a date part even when only the time is of interest.
        ''' XmlSerializer writes it as an xs:dateTime, so the date and any time-zone handling also
        ''' travel.
        ''' </summary>
        Private horaInicioField As Date
        
        ''' <summary>
        ''' The code never compares this value with HoraInicio, so nothing stops HoraFim from being
        ''' earlier than the start.
        ''' </summary>
        Private horaFimField As Date
        
        ''' <summary>
        ''' The same user type that the user classes above describe. Any subtype it holds must be
        ''' one listed in that chain's XmlInclude attributes.
        ''' </summary>
        Private utilizadorField As BriteRix.Sige3ws36.WSUtilizador
        
        Private turmaField As BriteRix.Sige3ws36.WSTurma
        
        ''' <summary>
        ''' False by default, so a record built locally without setting it is sent with the flag
        ''' off.
        ''' </summary>
        Private apagadoField As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Disciplina() As BriteRix.Sige3ws36.WSDisciplina
            Get
                Return Me.disciplinaField
            End Get
            Set
                Me.disciplinaField = value
                Me.RaisePropertyChanged("Disciplina")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property DiaDaSemanda() As DiasSemana
            Get
                Return Me.diaDaSemandaField
            End Get
            Set
                Me.diaDaSemandaField = value
                Me.RaisePropertyChanged("DiaDaSemanda")
            End Set
        End Property
        
        ''' <summary>
        ''' The elements come out in Order 0 through 6, and deserialization expects that sequence.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property HoraInicio() As Date
            Get
                Return Me.horaInicioField
            End Get
            Set
                Me.horaInicioField = value
                Me.RaisePropertyChanged("HoraInicio")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property HoraFim() As Date
            Get
                Return Me.horaFimField
            End Get
            Set
                Me.horaFimField = value
                Me.RaisePropertyChanged("HoraFim")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property Utilizador() As BriteRix.Sige3ws36.WSUtilizador
            Get
                Return Me.utilizadorField
            End Get
            Set
                Me.utilizadorField = value
                Me.RaisePropertyChanged("Utilizador")
            End Set
        End Property
        
        ''' <summary>
        ''' Holds a full WSTurma, which in turn carries that type's own ID and ExternalID.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property Turma() As BriteRix.Sige3ws36.WSTurma
            Get
                Return Me.turmaField
            End Get
            Set
                Me.turmaField = value
                Me.RaisePropertyChanged("Turma")
            End Set
        End Property
        
        ''' <summary>
        ''' As a value type it is always written, unlike the reference-typed members, which may be
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property Apagado() As Boolean
            Get
                Return Me.apagadoField
            End Get
            Set
                Me.apagadoField = value
                Me.RaisePropertyChanged("Apagado")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Base level for the subject chain, naming WSDisciplina and UpdatableEntityOfDisciplina for
    ''' the serializer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.WSDisciplina)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.UpdatableEntityOfDisciplina))>  _
    Public Class EntityWrapperOfDisciplina
        Inherits BriteRix.Sige3ws36.WSBase
        
    End Class
    
    ''' <summary>
    ''' Gives WSDisciplina its ID and ExternalID, following the same setter-plus-notification
    ''' pattern.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1015"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BriteRix.Sige3ws36.WSDisciplina))>  _
    Public Class UpdatableEntityOfDisciplina
        Inherits BriteRix.Sige3ws36.EntityWrapperOfDisciplina
        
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
    
    ''' <summary>
    ''' IsWrapped makes the message body a single element named GetImagemProduto in the service
    ''' namespace, with the produto part inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetImagemProduto", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetImagemProdutoRequest
        
        ''' <summary>
        ''' A public field rather than a property, so assigning it raises no change notification.
        ''' Order:=0 makes it the first body part.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public produto As BriteRix.Sige3ws36.WSProduto
        
        ''' <summary>
        ''' A parameterless constructor so the message can be created empty and filled in member by
        ''' member, as deserialization does.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the caller's reference as given, so later changes to that WSProduto are seen when
        ''' the message is sent.
        ''' </summary>
        Public Sub New(ByVal produto As BriteRix.Sige3ws36.WSProduto)
            MyBase.New
            Me.produto = produto
        End Sub
    End Class
    
    ''' <summary>
    ''' The response wrapper element is GetImagemProdutoResponse, holding one byte-array part.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetImagemProdutoResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetImagemProdutoResponse
        
        ''' <summary>
        ''' DataType base64Binary makes the byte array travel as base64 text within the element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary"),  _
         System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public GetImagemProdutoResult() As Byte
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the array reference passed in, so the caller and this message share the same
        ''' bytes.
        ''' </summary>
        Public Sub New(ByVal GetImagemProdutoResult() As Byte)
            MyBase.New
            Me.GetImagemProdutoResult = GetImagemProdutoResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Identifies the target user by a string external identifier, whereas AlterarFotoRequest uses
    ''' a numeric UtilizadorID.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="AlterarFotoUtilizadorByExternalID", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class AlterarFotoUtilizadorByExternalIDRequest
        
        ''' <summary>
        ''' Body part 0, written before foto inside the AlterarFotoUtilizadorByExternalID wrapper.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public UtilizadorExternalID As String
        
        ''' <summary>
        ''' Body part 1. The photo bytes are sent as base64 text after the identifier.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public foto() As Byte
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns both parts in body order, keeping the caller's references.
        ''' </summary>
        Public Sub New(ByVal UtilizadorExternalID As String, ByVal foto() As Byte)
            MyBase.New
            Me.UtilizadorExternalID = UtilizadorExternalID
            Me.foto = foto
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries one ResultOfInt64 part inside the AlterarFotoUtilizadorByExternalIDResponse wrapper.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="AlterarFotoUtilizadorByExternalIDResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class AlterarFotoUtilizadorByExternalIDResponse
        
        ''' <summary>
        ''' Its shape comes from ResultOfInt64, so this class only places it as the first body part.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public AlterarFotoUtilizadorByExternalIDResult As ResultOfInt64
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal AlterarFotoUtilizadorByExternalIDResult As ResultOfInt64)
            MyBase.New
            Me.AlterarFotoUtilizadorByExternalIDResult = AlterarFotoUtilizadorByExternalIDResult
        End Sub
    End Class
    
    ''' <summary>
    ''' The numeric-ID counterpart of the external-ID photo request, with the same two-part body
    ''' layout.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="AlterarFoto", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class AlterarFotoRequest
        
        ''' <summary>
        ''' A Long that defaults to 0, so a message built with the empty constructor sends 0 unless
        ''' this is set.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public UtilizadorID As Long
        
        ''' <summary>
        ''' Sent as base64 text after UtilizadorID, matching the part order of the external-ID
        ''' variant.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public foto() As Byte
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal UtilizadorID As Long, ByVal foto() As Byte)
            MyBase.New
            Me.UtilizadorID = UtilizadorID
            Me.foto = foto
        End Sub
    End Class
    
    ''' <summary>
    ''' The response has the same shape as the external-ID variant's, but the wrapper element name
    ''' is AlterarFotoResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="AlterarFotoResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class AlterarFotoResponse
        
        ''' <summary>
        ''' Public field, so it has no change notification, unlike the entity properties above.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public AlterarFotoResult As ResultOfInt64
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal AlterarFotoResult As ResultOfInt64)
            MyBase.New
            Me.AlterarFotoResult = AlterarFotoResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Takes only a string named Serial, so this lookup keys on that value rather than on an ID or
    ''' ExternalID.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetImagemUtilizador", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetImagemUtilizadorRequest
        
        ''' <summary>
        ''' Nothing unless assigned. The empty constructor leaves it unset.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public Serial As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Serial As String)
            MyBase.New
            Me.Serial = Serial
        End Sub
    End Class
    
    ''' <summary>
    ''' The wrapper element is GetImagemUtilizadorResponse, holding a single base64-encoded
    ''' byte-array part.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetImagemUtilizadorResponse", WrapperNamespace:="http://tempuri.org/", IsWrapped:=true)>  _
    Public Class GetImagemUtilizadorResponse
        
        ''' <summary>
        ''' Both attributes are needed: XmlElement sets the base64 encoding, and MessageBodyMember
        ''' places the part in the wrapped body.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary"),  _
         System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://tempuri.org/", Order:=0)>  _
        Public GetImagemUtilizadorResult() As Byte
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given array without copying it, so a caller that changes the array afterwards
        ''' changes this message's contents.
        ''' </summary>
        Public Sub New(ByVal GetImagemUtilizadorResult() As Byte)
            MyBase.New
            Me.GetImagemUtilizadorResult = GetImagemUtilizadorResult
        End Sub
    End Class
End Namespace
