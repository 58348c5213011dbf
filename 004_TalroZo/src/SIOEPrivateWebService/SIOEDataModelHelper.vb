' Declares the data contracts that DataContractSerializer reads and writes for the sioe service.
' Request wrappers carry either CodigoSIOE and DataReferencia keys or a whole record to submit.
' The record types are FichaTrabalhador, SaidaTrabalhador and AtividadeSocial, and AtividadeSocial
' is built from the smaller count and flag types further down. Every type here only holds
' properties, and all wire behaviour comes from the DataMember attributes, which fix element
' names, required elements, omission of defaults and XML order. Every class not derived from
' SIOERequest implements IExtensibleDataObject, so elements it does not recognise survive a
' read-then-write round trip.
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Web

Namespace SIOEPrivateWebService

    ''' <summary>
    ''' Query contract for an AtividadeSocial lookup. Both keys are IsRequired, so
    ''' DataContractSerializer throws a SerializationException when either element is absent on read
    ''' instead of leaving it Nothing. With no Order set, the two serialize alphabetically,
    ''' CodigoSIOE then DataReferencia. Any data members contributed by SIOERequest come first,
    ''' because base-class members are written before derived ones. DebuggerStepThrough, as on every
    ''' class here, makes the debugger step over these accessors.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="GetAtividadeSocialRequest")>
    Public Class GetAtividadeSocialRequest
        Inherits SIOERequest

        ''' <summary>
        ''' IsRequired only checks that the element is present, so an element sent as xsi:nil passes
        ''' and the property is Nothing. Handlers still need their own null check.
        ''' </summary>
        <DataMember(IsRequired:=True)>
        Public Property CodigoSIOE As String

        ''' <summary>
        ''' Carried as text rather than Date, so this contract does no parsing or format check. The
        ''' client's string reaches the handler unchanged.
        ''' </summary>
        <DataMember(IsRequired:=True)>
        Public Property DataReferencia As String

    End Class

    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="SubmitAtividadeSocialRequest")>
    Public Class SubmitAtividadeSocialRequest
        Inherits SIOERequest

        ''' <summary>
        ''' A message without the AtividadeSocial element fails deserialization, but a nil element
        ''' still passes and yields Nothing.
        ''' </summary>
        <DataMember(IsRequired:=True)>
        Public Property AtividadeSocial As AtividadeSocial

    End Class

    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="SubmitFichaTrabalhadorRequest")>
    Public Class SubmitFichaTrabalhadorRequest
        Inherits SIOERequest

        ''' <summary>
        ''' Unlike the AtividadeSocial submission, this member is optional: a missing element leaves
        ''' FichaTrabalhador as Nothing without an error. EmitDefaultValue keeps its default of
        ''' True, so a Nothing value is still written out as a nil element.
        ''' </summary>
        <DataMember()>
        Public Property FichaTrabalhador As FichaTrabalhador

    End Class

    ''' <summary>
    ''' One worker's record for a reference period. Members without Order come first,
    ''' alphabetically, then the ordered ones ascending, so the XML sequence is DataReferencia,
    ''' DadosTrabalhador, EntidadeOrigem, ExercicioFuncoes, Remuneracoes, CodigoSIOE. On read the
    ''' serializer expects this sequence. An element arriving out of place is treated as unknown,
    ''' and a required one then counts as missing, so changing an Order value alters the wire
    ''' contract.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="FichaTrabalhador")>
    Public Class FichaTrabalhador
        Implements IExtensibleDataObject

        ''' <summary>
        ''' Backing store for ExtensionData. It holds whatever elements the serializer could not map
        ''' to a member of this class.
        ''' </summary>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' The serializer works through the DataMember properties below, so the XML element names
        ''' come from the property names, not from these field names.
        ''' </summary>
        Private DataReferenciaField As String

        Private DadosTrabalhadorField As DadosTrabalhador

        Private EntidadeOrigemField As EntidadeOrigem

        Private ExercicioFuncoesField As ExercicioFuncoes

        Private RemuneracoesField As Remuneracoes

        Private CodigoSIOEField As String

        ''' <summary>
        ''' On deserialization the serializer fills this with unrecognised elements, and on
        ''' serialization it writes them back. Reading a record and re-sending it therefore keeps
        ''' data this contract does not model, and clearing or replacing the value drops that data.
        ''' The same mechanism applies to every other IExtensibleDataObject class in this file.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' No Order means the default position ahead of every ordered member. Being required, a
        ''' record missing this element fails to deserialize.
        ''' </summary>
        <DataMember(IsRequired:=True)>
        Public Property DataReferencia() As String
            Get
                Return Me.DataReferenciaField
            End Get
            Set(value As String)
                Me.DataReferenciaField = value
            End Set
        End Property

        ''' <summary>
        ''' Required as well as ordered: an absent DadosTrabalhador element throws on read. The
        ''' three optional sections that follow are simply left Nothing when absent.
        ''' </summary>
        <DataMember(IsRequired:=True, Order:=1)>
        Public Property DadosTrabalhador() As DadosTrabalhador
            Get
                Return Me.DadosTrabalhadorField
            End Get
            Set(value As DadosTrabalhador)
                Me.DadosTrabalhadorField = value
            End Set
        End Property

        ''' <summary>
        ''' EmitDefaultValue False leaves the element out entirely when the property is Nothing,
        ''' rather than writing a nil element. ExercicioFuncoes and Remuneracoes below behave the
        ''' same way.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False, Order:=2)>
        Public Property EntidadeOrigem() As EntidadeOrigem
            Get
                Return Me.EntidadeOrigemField
            End Get
            Set(value As EntidadeOrigem)
                Me.EntidadeOrigemField = value
            End Set
        End Property

        <DataMember(EmitDefaultValue:=False, Order:=3)>
        Public Property ExercicioFuncoes() As ExercicioFuncoes
            Get
                Return Me.ExercicioFuncoesField
            End Get
            Set(value As ExercicioFuncoes)
                Me.ExercicioFuncoesField = value
            End Set
        End Property

        <DataMember(EmitDefaultValue:=False, Order:=4)>
        Public Property Remuneracoes() As Remuneracoes
            Get
                Return Me.RemuneracoesField
            End Get
            Set(value As Remuneracoes)
                Me.RemuneracoesField = value
            End Set
        End Property

        ''' <summary>
        ''' Order 5 puts the entity code last in the XML. It is required, so a record without it
        ''' fails on read.
        ''' </summary>
        <DataMember(IsRequired:=True, Order:=5)>
        Public Property CodigoSIOE() As String
            Get
                Return Me.CodigoSIOEField
            End Get
            Set(value As String)
                Me.CodigoSIOEField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Exit record for one worker. Its contract namespace differs from the sioe namespace used by
    ''' the other types. When nested in a sioe request, the wrapping element is in sioe, but every
    ''' child element here is qualified with this type's own namespace. Children sent in the wrong
    ''' namespace are read as unknown and end up in ExtensionData. No member sets Order or
    ''' IsRequired, so all are optional and serialize alphabetically: CodigoSIOEEntidadeDestino,
    ''' DataEntradaEntidadeDestino, DataSaida, MotivoSaida, NIF, SubmotivoSaida.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="http://schemas.datacontract.org/2004/07/SIOE.Plus.Web.FacedWS.DataModel.Response", Name:="SaidaTrabalhador")>
    Public Class SaidaTrabalhador
        Implements IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private CodigoSIOEEntidadeDestinoField As String

        ''' <summary>
        ''' Nullable, so an absent destination entry date stays Nothing. A Nothing value is written
        ''' as a nil element because EmitDefaultValue keeps its default.
        ''' </summary>
        Private DataEntradaEntidadeDestinoField As System.Nullable(Of Date)

        ''' <summary>
        ''' Not nullable. If the element is missing on read, the field keeps Date's default of
        ''' midnight on 1 January of year 1, so an omitted exit date cannot be told apart from that
        ''' value.
        ''' </summary>
        Private DataSaidaField As Date

        Private MotivoSaidaField As String

        Private NIFField As String

        Private SubmotivoSaidaField As String

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property CodigoSIOEEntidadeDestino() As String
            Get
                Return Me.CodigoSIOEEntidadeDestinoField
            End Get
            Set(value As String)
                Me.CodigoSIOEEntidadeDestinoField = value
            End Set
        End Property

        <DataMember()>
        Public Property DataEntradaEntidadeDestino() As System.Nullable(Of Date)
            Get
                Return Me.DataEntradaEntidadeDestinoField
            End Get
            Set(value As System.Nullable(Of Date))
                Me.DataEntradaEntidadeDestinoField = value
            End Set
        End Property

        <DataMember()>
        Public Property DataSaida() As Date
            Get
                Return Me.DataSaidaField
            End Get
            Set(value As Date)
                Me.DataSaidaField = value
            End Set
        End Property

        <DataMember()>
        Public Property MotivoSaida() As String
            Get
                Return Me.MotivoSaidaField
            End Get
            Set(value As String)
                Me.MotivoSaidaField = value
            End Set
        End Property

        <DataMember()>
        Public Property NIF() As String
            Get
                Return Me.NIFField
            End Get
            Set(value As String)
                Me.NIFField = value
            End Set
        End Property

        <DataMember()>
        Public Property SubmotivoSaida() As String
            Get
                Return Me.SubmotivoSaidaField
            End Get
            Set(value As String)
                Me.SubmotivoSaidaField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Social-activity return that aggregates the section types below. CodigoSIOE, DataReferencia,
    ''' PessoasAoServico and TrabalhadoresNoEstrangeiro have no Order, so they come first in
    ''' alphabetical order, followed by the members ordered 4 through 20. The serializer uses only
    ''' relative order, so numbering from 4 leaves no gap in the XML. Unlike FichaTrabalhador, no
    ''' member here is IsRequired, so any section may be absent and is then Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="AtividadeSocial")>
    Public Class AtividadeSocial
        Implements IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private CodigoSIOEField As String

        Private DataReferenciaField As String

        Private PessoasAoServicoField As PessoasAoServico

        Private TrabalhadoresNoEstrangeiroField As TrabalhadoresNoEstrangeiro

        ''' <summary>
        ''' Array-valued members serialize as one wrapper element with a child per item. Nothing is
        ''' written as a nil element and an empty array as an empty element, and the two read back
        ''' as Nothing and a zero-length array respectively.
        ''' </summary>
        Private PostosTrabalhoPrevistosField() As PostosTrabalhoPrevistos

        Private PostosTrabalhoNaoOcupadosField() As PostosTrabalhoNaoOcupados

        Private MudancaSituacaoTrabalhadoresField() As MudancaSituacaoTrabalhadores

        Private FiliacaoSindicalField As FiliacaoSindical

        Private TrabalhoSuplementarField As TrabalhoSuplementar

        Private TrabalhadoresTemporariosField As TrabalhadoresTemporarios

        Private FluxoEntradasSaidasField As FluxoEntradasSaidas

        Private DadosEconomicosEntidadeEmpregadoraField As DadosEconomicosEntidadeEmpregadora

        Private EncargosPessoalField As EncargosPessoal

        Private EncargosFormacaoProfissionalField As EncargosFormacaoProfissional

        Private SegurancaESaudeField As SegurancaESaude

        Private EncargosRegimesComplementaresProtecaoSocialAdministradosEntidadeEmpregadoraField As EncargosRegimesComplementaresProtecaoSocialAdministradosEntidadeEmpregadora

        Private EncargosRegimesComplementaresProtecaoSocialNaoAdministradosEntidadeEmpregadoraField As EncargosRegimesComplementaresProtecaoSocialNaoAdministradosEntidadeEmpregadora

        Private PotencialMaximoAnualField() As PotencialMaximoAnual

        Private HorasNaoTrabalhadasField() As HorasNaoTrabalhadas

        Private ProcessosDisciplinaresField As ProcessosDisciplinares

        Private ComissaoTrabalhadoresField As ComissaoTrabalhadores

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike GetAtividadeSocialRequest and FichaTrabalhador, the key fields here are optional.
        ''' A submitted AtividadeSocial may therefore arrive with CodigoSIOE or DataReferencia set
        ''' to Nothing.
        ''' </summary>
        <DataMember()>
        Public Property CodigoSIOE() As String
            Get
                Return Me.CodigoSIOEField
            End Get
            Set(value As String)
                Me.CodigoSIOEField = value
            End Set
        End Property

        <DataMember()>
        Public Property DataReferencia() As String
            Get
                Return Me.DataReferenciaField
            End Get
            Set(value As String)
                Me.DataReferenciaField = value
            End Set
        End Property

        <DataMember()>
        Public Property PessoasAoServico() As PessoasAoServico
            Get
                Return Me.PessoasAoServicoField
            End Get
            Set(value As PessoasAoServico)
                Me.PessoasAoServicoField = value
            End Set
        End Property

        <DataMember()>
        Public Property TrabalhadoresNoEstrangeiro() As TrabalhadoresNoEstrangeiro
            Get
                Return Me.TrabalhadoresNoEstrangeiroField
            End Get
            Set(value As TrabalhadoresNoEstrangeiro)
                Me.TrabalhadoresNoEstrangeiroField = value
            End Set
        End Property

        ''' <summary>
        ''' Order 4 is the lowest explicit value in this class, so this is the first element after
        ''' the four unordered ones.
        ''' </summary>
        <DataMember(Order:=4)>
        Public Property PostosTrabalhoPrevistos() As PostosTrabalhoPrevistos()
            Get
                Return Me.PostosTrabalhoPrevistosField
            End Get
            Set(value As PostosTrabalhoPrevistos())
                Me.PostosTrabalhoPrevistosField = value
            End Set
        End Property

        <DataMember(Order:=5)>
        Public Property PostosTrabalhoNaoOcupados() As PostosTrabalhoNaoOcupados()
            Get
                Return Me.PostosTrabalhoNaoOcupadosField
            End Get
            Set(value As PostosTrabalhoNaoOcupados())
                Me.PostosTrabalhoNaoOcupadosField = value
            End Set
        End Property

        <DataMember(Order:=6)>
        Public Property MudancaSituacaoTrabalhadores() As MudancaSituacaoTrabalhadores()
            Get
                Return Me.MudancaSituacaoTrabalhadoresField
            End Get
            Set(value As MudancaSituacaoTrabalhadores())
                Me.MudancaSituacaoTrabalhadoresField = value
            End Set
        End Property

        <DataMember(Order:=7)>
        Public Property FiliacaoSindical() As FiliacaoSindical
            Get
                Return Me.FiliacaoSindicalField
            End Get
            Set(value As FiliacaoSindical)
                Me.FiliacaoSindicalField = value
            End Set
        End Property

        <DataMember(Order:=8)>
        Public Property TrabalhoSuplementar() As TrabalhoSuplementar
            Get
                Return Me.TrabalhoSuplementarField
            End Get
            Set(value As TrabalhoSuplementar)
                Me.TrabalhoSuplementarField = value
            End Set
        End Property

        <DataMember(Order:=9)>
        Public Property TrabalhadoresTemporarios() As TrabalhadoresTemporarios
            Get
                Return Me.TrabalhadoresTemporariosField
            End Get
            Set(value As TrabalhadoresTemporarios)
                Me.TrabalhadoresTemporariosField = value
            End Set
        End Property

        <DataMember(Order:=10)>
        Public Property FluxoEntradasSaidas() As FluxoEntradasSaidas
            Get
                Return Me.FluxoEntradasSaidasField
            End Get
            Set(value As FluxoEntradasSaidas)
                Me.FluxoEntradasSaidasField = value
            End Set
        End Property

        <DataMember(Order:=11)>
        Public Property DadosEconomicosEntidadeEmpregadora() As DadosEconomicosEntidadeEmpregadora
            Get
                Return Me.DadosEconomicosEntidadeEmpregadoraField
            End Get
            Set(value As DadosEconomicosEntidadeEmpregadora)
                Me.DadosEconomicosEntidadeEmpregadoraField = value
            End Set
        End Property

        <DataMember(Order:=12)>
        Public Property EncargosPessoal() As EncargosPessoal
            Get
                Return Me.EncargosPessoalField
            End Get
            Set(value As EncargosPessoal)
                Me.EncargosPessoalField = value
            End Set
        End Property

        <DataMember(Order:=13)>
        Public Property EncargosFormacaoProfissional() As EncargosFormacaoProfissional
            Get
                Return Me.EncargosFormacaoProfissionalField
            End Get
            Set(value As EncargosFormacaoProfissional)
                Me.EncargosFormacaoProfissionalField = value
            End Set
        End Property

        <DataMember(Order:=14)>
        Public Property SegurancaESaude() As SegurancaESaude
            Get
                Return Me.SegurancaESaudeField
            End Get
            Set(value As SegurancaESaude)
                Me.SegurancaESaudeField = value
            End Set
        End Property

        ''' <summary>
        ''' The DataMember sets no Name, so the XML element name is this full property name.
        ''' Renaming the property changes the wire contract.
        ''' </summary>
        <DataMember(Order:=15)>
        Public Property EncargosRegimesComplementaresProtecaoSocialAdministradosEntidadeEmpregadora() As EncargosRegimesComplementaresProtecaoSocialAdministradosEntidadeEmpregadora
            Get
                Return Me.EncargosRegimesComplementaresProtecaoSocialAdministradosEntidadeEmpregadoraField
            End Get
            Set(value As EncargosRegimesComplementaresProtecaoSocialAdministradosEntidadeEmpregadora)
                Me.EncargosRegimesComplementaresProtecaoSocialAdministradosEntidadeEmpregadoraField = value
            End Set
        End Property

        <DataMember(Order:=16)>
        Public Property EncargosRegimesComplementaresProtecaoSocialNaoAdministradosEntidadeEmpregadora() As EncargosRegimesComplementaresProtecaoSocialNaoAdministradosEntidadeEmpregadora
            Get
                Return Me.EncargosRegimesComplementaresProtecaoSocialNaoAdministradosEntidadeEmpregadoraField
            End Get
            Set(value As EncargosRegimesComplementaresProtecaoSocialNaoAdministradosEntidadeEmpregadora)
                Me.EncargosRegimesComplementaresProtecaoSocialNaoAdministradosEntidadeEmpregadoraField = value
            End Set
        End Property

        <DataMember(Order:=17)>
        Public Property PotencialMaximoAnual() As PotencialMaximoAnual()
            Get
                Return Me.PotencialMaximoAnualField
            End Get
            Set(value As PotencialMaximoAnual())
                Me.PotencialMaximoAnualField = value
            End Set
        End Property

        <DataMember(Order:=18)>
        Public Property HorasNaoTrabalhadas() As HorasNaoTrabalhadas()
            Get
                Return Me.HorasNaoTrabalhadasField
            End Get
            Set(value As HorasNaoTrabalhadas())
                Me.HorasNaoTrabalhadasField = value
            End Set
        End Property

        <DataMember(Order:=19)>
        Public Property ProcessosDisciplinares() As ProcessosDisciplinares
            Get
                Return Me.ProcessosDisciplinaresField
            End Get
            Set(value As ProcessosDisciplinares)
                Me.ProcessosDisciplinaresField = value
            End Set
        End Property

        ''' <summary>
        ''' Order 20 is the highest value, so this section is always the last element of the return.
        ''' </summary>
        <DataMember(Order:=20)>
        Public Property ComissaoTrabalhadores() As ComissaoTrabalhadores
            Get
                Return Me.ComissaoTrabalhadoresField
            End Get
            Set(value As ComissaoTrabalhadores)
                Me.ComissaoTrabalhadoresField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Headcount figures for the year. None of the three members sets Order, so they serialize
    ''' alphabetically by ordinal comparison: Em1Janeiro, Em31Dezembro, MediaAno, since '1' sorts
    ''' before '3'.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="PessoasAoServico")>
    Public Class PessoasAoServico
        Implements IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Nullable(Of Long) separates a figure that was not reported (Nothing, written as a nil
        ''' element) from a reported zero. The other Nullable(Of Long) members in this file follow
        ''' the same rule.
        ''' </summary>
        Private Em1JaneiroField As System.Nullable(Of Long)

        Private Em31DezembroField As System.Nullable(Of Long)

        Private MediaAnoField As System.Nullable(Of Long)

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property Em1Janeiro() As System.Nullable(Of Long)
            Get
                Return Me.Em1JaneiroField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.Em1JaneiroField = value
            End Set
        End Property

        <DataMember()>
        Public Property Em31Dezembro() As System.Nullable(Of Long)
            Get
                Return Me.Em31DezembroField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.Em31DezembroField = value
            End Set
        End Property

        <DataMember()>
        Public Property MediaAno() As System.Nullable(Of Long)
            Get
                Return Me.MediaAnoField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.MediaAnoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Order is set only on NrDeslocacoes, so the unordered NrTrabalhadoresDeslocados comes first.
    ''' Alphabetically NrDeslocacoes would lead, so removing Order:=1 would swap the two elements.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="TrabalhadoresNoEstrangeiro")>
    Public Class TrabalhadoresNoEstrangeiro
        Implements IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private NrTrabalhadoresDeslocadosField As System.Nullable(Of Long)

        Private NrDeslocacoesField As System.Nullable(Of Long)

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property NrTrabalhadoresDeslocados() As System.Nullable(Of Long)
            Get
                Return Me.NrTrabalhadoresDeslocadosField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.NrTrabalhadoresDeslocadosField = value
            End Set
        End Property

        <DataMember(Order:=1)>
        Public Property NrDeslocacoes() As System.Nullable(Of Long)
            Get
                Return Me.NrDeslocacoesField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.NrDeslocacoesField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Em31Outubro is the only unordered member, so it comes first, followed by Em31Dezembro,
    ''' Registado and Associacao by their Order values.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="FiliacaoSindical")>
    Public Class FiliacaoSindical
        Implements IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private Em31OutubroField As System.Nullable(Of Long)

        Private Em31DezembroField As System.Nullable(Of Long)

        ''' <summary>
        ''' Plain Boolean, not nullable. A missing element reads as False, and False is always
        ''' written, so an unanswered flag and a false one look the same.
        ''' </summary>
        Private RegistadoField As Boolean

        Private AssociacaoField As String

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property Em31Outubro() As System.Nullable(Of Long)
            Get
                Return Me.Em31OutubroField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.Em31OutubroField = value
            End Set
        End Property

        <DataMember(Order:=1)>
        Public Property Em31Dezembro() As System.Nullable(Of Long)
            Get
                Return Me.Em31DezembroField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.Em31DezembroField = value
            End Set
        End Property

        <DataMember(Order:=2)>
        Public Property Registado() As Boolean
            Get
                Return Me.RegistadoField
            End Get
            Set(value As Boolean)
                Me.RegistadoField = value
            End Set
        End Property

        <DataMember(Order:=3)>
        Public Property Associacao() As String
            Get
                Return Me.AssociacaoField
            End Get
            Set(value As String)
                Me.AssociacaoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' HorasAdicionais and RelacaoNominal carry no Order, so they come first in that alphabetical
    ''' order, then HorasSuplementares at Order 2. No member uses Order 1, which changes nothing in
    ''' the output.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="TrabalhoSuplementar")>
    Public Class TrabalhoSuplementar
        Implements IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Like Registado, a missing element reads as False and cannot be told apart from an
        ''' explicit False.
        ''' </summary>
        Private HorasAdicionaisField As Boolean

        Private RelacaoNominalField As System.Nullable(Of Long)

        Private HorasSuplementaresField() As TempoTrabalhoSuplementar

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property HorasAdicionais() As Boolean
            Get
                Return Me.HorasAdicionaisField
            End Get
            Set(value As Boolean)
                Me.HorasAdicionaisField = value
            End Set
        End Property

        <DataMember()>
        Public Property RelacaoNominal() As System.Nullable(Of Long)
            Get
                Return Me.RelacaoNominalField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.RelacaoNominalField = value
            End Set
        End Property

        <DataMember(Order:=2)>
        Public Property HorasSuplementares() As TempoTrabalhoSuplementar()
            Get
                Return Me.HorasSuplementaresField
            End Get
            Set(value As TempoTrabalhoSuplementar())
                Me.HorasSuplementaresField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same members and alphabetical order as PessoasAoServico: Em1Janeiro, Em31Dezembro, MediaAno.
    ''' Its contract name is different, so the XML type is distinct and one class cannot stand in
    ''' for the other in a message.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="TrabalhadoresTemporarios")>
    Public Class TrabalhadoresTemporarios
        Implements IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private Em1JaneiroField As System.Nullable(Of Long)

        Private Em31DezembroField As System.Nullable(Of Long)

        Private MediaAnoField As System.Nullable(Of Long)

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property Em1Janeiro() As System.Nullable(Of Long)
            Get
                Return Me.Em1JaneiroField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.Em1JaneiroField = value
            End Set
        End Property

        <DataMember()>
        Public Property Em31Dezembro() As System.Nullable(Of Long)
            Get
                Return Me.Em31DezembroField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.Em31DezembroField = value
            End Set
        End Property

        <DataMember()>
        Public Property MediaAno() As System.Nullable(Of Long)
            Get
                Return Me.MediaAnoField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.MediaAnoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The explicit Order values keep women before men within entries and within exits:
    ''' EntradaMulheres first as the only unordered member, then EntradaHomens, SaidaMulheres,
    ''' SaidaHomens. Without Order, the alphabetical result would be EntradaHomens, EntradaMulheres,
    ''' SaidaHomens, SaidaMulheres.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),
     System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"),
     DataContract([Namespace]:="sioe", Name:="FluxoEntradasSaidas")>
    Public Class FluxoEntradasSaidas
        Implements IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private EntradaMulheresField As System.Nullable(Of Long)

        Private EntradaHomensField As System.Nullable(Of Long)

        Private SaidaMulheresField As System.Nullable(Of Long)

        Private SaidaHomensField As System.Nullable(Of Long)

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <DataMember()>
        Public Property EntradaMulheres() As System.Nullable(Of Long)
            Get
                Return Me.EntradaMulheresField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.EntradaMulheresField = value
            End Set
        End Property

        <DataMember(Order:=1)>
        Public Property EntradaHomens() As System.Nullable(Of Long)
            Get
                Return Me.EntradaHomensField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.EntradaHomensField = value
            End Set
        End Property

        <DataMember(Order:=2)>
        Public Property SaidaMulheres() As System.Nullable(Of Long)
            Get
                Return Me.SaidaMulheresField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.SaidaMulheresField = value
            End Set
        End Property

        <DataMember(Order:=3)>
        Public Property SaidaHomens() As System.Nullable(Of Long)
            Get
                Return Me.SaidaHomensField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.SaidaHomensField = value
            End Set
        End Property
    End Class

End Namespace
