' Defines the data-contract classes that carry an employing entity's yearly economic figures,
' personnel, training and safety costs, supplementary social-protection charges, disciplinary case
' counts, workers' committee figures, and per-post job, hour and absence rows, all under the XML
' namespace sioe. Every class is a plain property bag: each property reads or writes one private
' field with no checks, conversion or copying, so any validation or derived totals must come from
' the code that fills or reads them. Element order on the wire comes from each member's DataMember
' Order: members without one come first, alphabetically, then the numbered ones in ascending
' order. Every class implements IExtensibleDataObject, so elements this side does not recognise
' are kept in ExtensionData and written back when the same instance is serialized again. Arrays of
' nested item types link the larger groups to their detail rows.
Namespace SIOEPrivateWebService

    ''' <summary>
    ''' Holds one set of economic figures for an employing entity. All fourteen data values are
    ''' Nullable, so each one can be left as Nothing; with the default EmitDefaultValue such a
    ''' member is written as a nil element, not dropped and not sent as zero. Step Into passes over
    ''' the accessors because of DebuggerStepThrough.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="DadosEconomicosEntidadeEmpregadora", [Namespace]:="sioe")>  _
    Public Class DadosEconomicosEntidadeEmpregadora
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        ''' <summary>
        ''' The serializer fills this with any incoming elements that match no member here. Writing
        ''' the same instance out again re-emits them, so clearing it or building a fresh instance
        ''' loses that data on the next send.
        ''' </summary>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' This amount and the year in AnoDoVolumeDeNegociosField are independent fields; setting
        ''' one never updates or checks the other, so callers must keep the pair consistent.
        ''' </summary>
        Private VolumeDeNegociosField As System.Nullable(Of Decimal)

        Private AnoDoVolumeDeNegociosField As System.Nullable(Of Integer)

        Private CapitalSocialTotalField As System.Nullable(Of Decimal)

        ''' <summary>
        ''' The three percentage splits are stored as given. Nothing here checks that they add up to
        ''' 100 or that they relate to CapitalSocialTotalField; for example 60, 30 and 30 would be
        ''' accepted and sent unchanged.
        ''' </summary>
        Private ReparticaoPercentualCapitalSocialPrivadoNacionalField As System.Nullable(Of Decimal)

        Private ReparticaoPercentualCapitalSocialPublicoNacionalField As System.Nullable(Of Decimal)

        Private ReparticaoPercentualCapitalSocialEstrangeiroField As System.Nullable(Of Decimal)

        ''' <summary>
        ''' Like the turnover pair above, this value and AnoVABField are stored separately and are
        ''' only linked by the caller's choice of values.
        ''' </summary>
        Private VABField As System.Nullable(Of Decimal)

        Private AnoVABField As System.Nullable(Of Integer)

        Private CustoPessoalField As System.Nullable(Of Decimal)

        Private AmortizacoesField As System.Nullable(Of Decimal)

        Private ProvisoesField As System.Nullable(Of Decimal)

        Private CustosFinanceirosField As System.Nullable(Of Decimal)

        Private IRSField As System.Nullable(Of Decimal)

        Private ResultadoLiquidoField As System.Nullable(Of Decimal)

        ''' <summary>
        ''' Implements IExtensibleDataObject; the getter and setter expose the extension field as
        ''' is, so assigning another instance's ExtensionData carries its unknown elements across.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' Having no Order, this member is written before every numbered member, so the sequence on
        ''' the wire is VolumeDeNegocios, then Order 1 through 13 as listed below.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property VolumeDeNegocios() As System.Nullable(Of Decimal)
            Get
                Return Me.VolumeDeNegociosField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.VolumeDeNegociosField = value
            End Set
        End Property

        ''' <summary>
        ''' Order numbers fix the element sequence the serializer writes and expects to read;
        ''' renumbering any of them changes the XML layout that the other side must match.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>
        Public Property AnoDoVolumeDeNegocios() As System.Nullable(Of Integer)
            Get
                Return Me.AnoDoVolumeDeNegociosField
            End Get
            Set(value As System.Nullable(Of Integer))
                Me.AnoDoVolumeDeNegociosField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property CapitalSocialTotal() As System.Nullable(Of Decimal)
            Get
                Return Me.CapitalSocialTotalField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.CapitalSocialTotalField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>
        Public Property ReparticaoPercentualCapitalSocialPrivadoNacional() As System.Nullable(Of Decimal)
            Get
                Return Me.ReparticaoPercentualCapitalSocialPrivadoNacionalField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.ReparticaoPercentualCapitalSocialPrivadoNacionalField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>
        Public Property ReparticaoPercentualCapitalSocialPublicoNacional() As System.Nullable(Of Decimal)
            Get
                Return Me.ReparticaoPercentualCapitalSocialPublicoNacionalField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.ReparticaoPercentualCapitalSocialPublicoNacionalField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>
        Public Property ReparticaoPercentualCapitalSocialEstrangeiro() As System.Nullable(Of Decimal)
            Get
                Return Me.ReparticaoPercentualCapitalSocialEstrangeiroField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.ReparticaoPercentualCapitalSocialEstrangeiroField = value
            End Set
        End Property

        ''' <summary>
        ''' Order 6 keeps this after the three percentage members, which are 3 to 5, and before its
        ''' year, AnoVAB, at 7.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>
        Public Property VAB() As System.Nullable(Of Decimal)
            Get
                Return Me.VABField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.VABField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>
        Public Property AnoVAB() As System.Nullable(Of Integer)
            Get
                Return Me.AnoVABField
            End Get
            Set(value As System.Nullable(Of Integer))
                Me.AnoVABField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=8)>
        Public Property CustoPessoal() As System.Nullable(Of Decimal)
            Get
                Return Me.CustoPessoalField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.CustoPessoalField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>
        Public Property Amortizacoes() As System.Nullable(Of Decimal)
            Get
                Return Me.AmortizacoesField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.AmortizacoesField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)>
        Public Property Provisoes() As System.Nullable(Of Decimal)
            Get
                Return Me.ProvisoesField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.ProvisoesField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)>
        Public Property CustosFinanceiros() As System.Nullable(Of Decimal)
            Get
                Return Me.CustosFinanceirosField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.CustosFinanceirosField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=12)>
        Public Property IRS() As System.Nullable(Of Decimal)
            Get
                Return Me.IRSField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.IRSField = value
            End Set
        End Property

        ''' <summary>
        ''' Highest Order in this class, so this is always the last element written, after IRS at
        ''' 12.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=13)>
        Public Property ResultadoLiquido() As System.Nullable(Of Decimal)
            Get
                Return Me.ResultadoLiquidoField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.ResultadoLiquidoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Groups personnel cost amounts with three arrays of detail items. RemuneracaoBase and
    ''' SubsidioFeriasNatal both lack an Order, so they are written first in alphabetical order:
    ''' RemuneracaoBase, then SubsidioFeriasNatal. PremiosDesempenho follows at 2 and OutrosPremios
    ''' at 3. No member uses Order 1, and the gap has no effect because only the relative order
    ''' counts.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="EncargosPessoal", [Namespace]:="sioe")>  _
    Public Class EncargosPessoal
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private RemuneracaoBaseField As System.Nullable(Of Decimal)

        Private SubsidioFeriasNatalField As System.Nullable(Of Decimal)

        Private PremiosDesempenhoField As System.Nullable(Of Decimal)

        Private OutrosPremiosField As System.Nullable(Of Decimal)

        ''' <summary>
        ''' The three array fields hold whatever array the setter received. The array is not copied,
        ''' so changes made to its items through the caller's reference also appear here.
        ''' </summary>
        Private SuplementosRemuneratoriosField() As SuplementoRemuneratorio

        Private PensoesSociaisField() As PensaoSocial

        Private BeneficiosSociaisField() As BeneficioSocial

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' No Order, so this shares the first position with SubsidioFeriasNatal and is placed ahead
        ''' of it only because R sorts before S.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property RemuneracaoBase() As System.Nullable(Of Decimal)
            Get
                Return Me.RemuneracaoBaseField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.RemuneracaoBaseField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property SubsidioFeriasNatal() As System.Nullable(Of Decimal)
            Get
                Return Me.SubsidioFeriasNatalField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.SubsidioFeriasNatalField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property PremiosDesempenho() As System.Nullable(Of Decimal)
            Get
                Return Me.PremiosDesempenhoField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.PremiosDesempenhoField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>
        Public Property OutrosPremios() As System.Nullable(Of Decimal)
            Get
                Return Me.OutrosPremiosField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.OutrosPremiosField = value
            End Set
        End Property

        ''' <summary>
        ''' A Nothing array and an empty array serialize differently: Nothing gives a nil element,
        ''' while an empty array gives an element with no items. Callers that test for "no
        ''' supplements" must therefore handle both cases.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>
        Public Property SuplementosRemuneratorios() As SuplementoRemuneratorio()
            Get
                Return Me.SuplementosRemuneratoriosField
            End Get
            Set(value As SuplementoRemuneratorio())
                Me.SuplementosRemuneratoriosField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>
        Public Property PensoesSociais() As PensaoSocial()
            Get
                Return Me.PensoesSociaisField
            End Get
            Set(value As PensaoSocial())
                Me.PensoesSociaisField = value
            End Set
        End Property

        ''' <summary>
        ''' Highest Order in this class, so the benefits array is always written last, after
        ''' PensoesSociais at 5.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>
        Public Property BeneficiosSociais() As BeneficioSocial()
            Get
                Return Me.BeneficiosSociaisField
            End Get
            Set(value As BeneficioSocial())
                Me.BeneficiosSociaisField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds training cost and funding amounts. RemuneracaoHorasFormacao and
    ''' RestanteFinanciamentoEntidadeEmpregadora have no Order and sort alphabetically. Rem comes
    ''' before Res, so the sequence is RemuneracaoHorasFormacao,
    ''' RestanteFinanciamentoEntidadeEmpregadora, FinanciamentoUE at 2, then OutroFinanciamento at
    ''' 3.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="EncargosFormacaoProfissional", [Namespace]:="sioe")>  _
    Public Class EncargosFormacaoProfissional
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Each funding amount is independent and Nullable. No total is computed or enforced, so a
        ''' missing part stays Nothing rather than being treated as zero.
        ''' </summary>
        Private RemuneracaoHorasFormacaoField As System.Nullable(Of Decimal)

        Private RestanteFinanciamentoEntidadeEmpregadoraField As System.Nullable(Of Decimal)

        Private FinanciamentoUEField As System.Nullable(Of Decimal)

        Private OutroFinanciamentoField As System.Nullable(Of Decimal)

        ''' <summary>
        ''' Same extension-data handling as the other classes: incoming elements with no matching
        ''' member are stored here and written back on the next serialization of this instance.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property RemuneracaoHorasFormacao() As System.Nullable(Of Decimal)
            Get
                Return Me.RemuneracaoHorasFormacaoField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.RemuneracaoHorasFormacaoField = value
            End Set
        End Property

        ''' <summary>
        ''' Shares the unnumbered first group with RemuneracaoHorasFormacao; renaming either
        ''' property alone could swap their places on the wire.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property RestanteFinanciamentoEntidadeEmpregadora() As System.Nullable(Of Decimal)
            Get
                Return Me.RestanteFinanciamentoEntidadeEmpregadoraField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.RestanteFinanciamentoEntidadeEmpregadoraField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property FinanciamentoUE() As System.Nullable(Of Decimal)
            Get
                Return Me.FinanciamentoUEField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.FinanciamentoUEField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>
        Public Property OutroFinanciamento() As System.Nullable(Of Decimal)
            Get
                Return Me.OutroFinanciamentoField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.OutroFinanciamentoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds safety and health spending amounts, all Nullable(Of Decimal).
    ''' OrganizacaoServicosSegurancaSaude has no Order and is written first, followed by Order 1
    ''' through 4.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SegurancaESaude", [Namespace]:="sioe")>  _
    Public Class SegurancaESaude
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private OrganizacaoServicosSegurancaSaudeField As System.Nullable(Of Decimal)

        Private OrganizacaoEspacosTrabalhoField As System.Nullable(Of Decimal)

        Private AquisicaoBensEquipamentosField As System.Nullable(Of Decimal)

        Private FormacaoInformacaoConsultaField As System.Nullable(Of Decimal)

        ''' <summary>
        ''' Has the same name as a field in EncargosFormacaoProfissional, but the two belong to
        ''' separate classes and contracts, so their values never affect each other.
        ''' </summary>
        Private OutroFinanciamentoField As System.Nullable(Of Decimal)

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property OrganizacaoServicosSegurancaSaude() As System.Nullable(Of Decimal)
            Get
                Return Me.OrganizacaoServicosSegurancaSaudeField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.OrganizacaoServicosSegurancaSaudeField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>
        Public Property OrganizacaoEspacosTrabalho() As System.Nullable(Of Decimal)
            Get
                Return Me.OrganizacaoEspacosTrabalhoField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.OrganizacaoEspacosTrabalhoField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property AquisicaoBensEquipamentos() As System.Nullable(Of Decimal)
            Get
                Return Me.AquisicaoBensEquipamentosField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.AquisicaoBensEquipamentosField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>
        Public Property FormacaoInformacaoConsulta() As System.Nullable(Of Decimal)
            Get
                Return Me.FormacaoInformacaoConsultaField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.FormacaoInformacaoConsultaField = value
            End Set
        End Property

        ''' <summary>
        ''' Order 4 is the highest here, so this amount is always the last element of the contract.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>
        Public Property OutroFinanciamento() As System.Nullable(Of Decimal)
            Get
                Return Me.OutroFinanciamentoField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.OutroFinanciamentoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Carries three arrays of supplementary-scheme charge items: sickness subsidies, pensions and
    ''' other benefits, written in that order (no Order, then 1, then 2). Its members, types and
    ''' Orders match the NaoAdministrados class below. The two still differ in contract name and CLR
    ''' type, so one cannot be assigned where the other is expected; converting between them means
    ''' copying the three array references.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="EncargosRegimesComplementaresProtecaoSocialAdministradosEntidadeEmpregadora", [Namespace]:="sioe")>  _
    Public Class EncargosRegimesComplementaresProtecaoSocialAdministradosEntidadeEmpregadora
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Stores the caller's array by reference. A Nothing array is written as a nil element, and
        ''' an empty array as an element with no items.
        ''' </summary>
        Private SubsidiosDoencaField() As SubsidioDoenca

        Private PensoesField() As Pensao

        Private OutrasPrestacoesField() As OutraPrestacao

        ''' <summary>
        ''' Unknown elements from incoming data are kept here so that re-serializing this instance
        ''' does not drop them.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property SubsidiosDoenca() As SubsidioDoenca()
            Get
                Return Me.SubsidiosDoencaField
            End Get
            Set(value As SubsidioDoenca())
                Me.SubsidiosDoencaField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>
        Public Property Pensoes() As Pensao()
            Get
                Return Me.PensoesField
            End Get
            Set(value As Pensao())
                Me.PensoesField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property OutrasPrestacoes() As OutraPrestacao()
            Get
                Return Me.OutrasPrestacoesField
            End Get
            Set(value As OutraPrestacao())
                Me.OutrasPrestacoesField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same member layout as the Administrados class above: SubsidiosDoenca first, then Pensoes at
    ''' 1 and OutrasPrestacoes at 2. Only the contract name tells the two apart.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="EncargosRegimesComplementaresProtecaoSocialNaoAdministradosEntidadeEmpregadora", [Namespace]:="sioe")>  _
    Public Class EncargosRegimesComplementaresProtecaoSocialNaoAdministradosEntidadeEmpregadora
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' As in the sibling class, the arrays are stored without copying, so later changes to the
        ''' caller's array show up here before serialization.
        ''' </summary>
        Private SubsidiosDoencaField() As SubsidioDoenca

        Private PensoesField() As Pensao

        Private OutrasPrestacoesField() As OutraPrestacao

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property SubsidiosDoenca() As SubsidioDoenca()
            Get
                Return Me.SubsidiosDoencaField
            End Get
            Set(value As SubsidioDoenca())
                Me.SubsidiosDoencaField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>
        Public Property Pensoes() As Pensao()
            Get
                Return Me.PensoesField
            End Get
            Set(value As Pensao())
                Me.PensoesField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property OutrasPrestacoes() As OutraPrestacao()
            Get
                Return Me.OutrasPrestacoesField
            End Get
            Set(value As OutraPrestacao())
                Me.OutrasPrestacoesField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds counts of disciplinary cases and an array of decisions. The three counts are
    ''' Nullable(Of Decimal), so a fractional value such as 2.5 would be accepted and sent as is.
    ''' Nothing here relates the carried-over, opened and carried-forward counts to each other or to
    ''' the number of decisions.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ProcessosDisciplinares", [Namespace]:="sioe")>  _
    Public Class ProcessosDisciplinares
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Written first because it has no Order; the two counts at Order 1 and 2 follow it.
        ''' </summary>
        Private ProcessosTransitadosAnoAnteriorField As System.Nullable(Of Decimal)

        Private ProcessosInstauradosAnoField As System.Nullable(Of Decimal)

        Private ProcessosTransitadosAnoSeguinteField As System.Nullable(Of Decimal)

        Private DecisaoProcessoDisciplinarField() As DecisaoProcessoDisciplinar

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property ProcessosTransitadosAnoAnterior() As System.Nullable(Of Decimal)
            Get
                Return Me.ProcessosTransitadosAnoAnteriorField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.ProcessosTransitadosAnoAnteriorField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>
        Public Property ProcessosInstauradosAno() As System.Nullable(Of Decimal)
            Get
                Return Me.ProcessosInstauradosAnoField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.ProcessosInstauradosAnoField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>
        Public Property ProcessosTransitadosAnoSeguinte() As System.Nullable(Of Decimal)
            Get
                Return Me.ProcessosTransitadosAnoSeguinteField
            End Get
            Set(value As System.Nullable(Of Decimal))
                Me.ProcessosTransitadosAnoSeguinteField = value
            End Set
        End Property

        ''' <summary>
        ''' The property has the same name as its element type. Order 3 places the array after the
        ''' three counts.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>
        Public Property DecisaoProcessoDisciplinar() As DecisaoProcessoDisciplinar()
            Get
                Return Me.DecisaoProcessoDisciplinarField
            End Get
            Set(value As DecisaoProcessoDisciplinar())
                Me.DecisaoProcessoDisciplinarField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds two Nullable(Of Integer) counts. Neither member has an Order, so both are written
    ''' alphabetically: NumeroElementos, then NumeroVotantes.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ComissaoTrabalhadores", [Namespace]:="sioe")>  _
    Public Class ComissaoTrabalhadores
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Nullable, so an unknown count can be sent as nil instead of zero. No relation between
        ''' the two counts is checked.
        ''' </summary>
        Private NumeroElementosField As System.Nullable(Of Integer)

        Private NumeroVotantesField As System.Nullable(Of Integer)

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property NumeroElementos() As System.Nullable(Of Integer)
            Get
                Return Me.NumeroElementosField
            End Get
            Set(value As System.Nullable(Of Integer))
                Me.NumeroElementosField = value
            End Set
        End Property

        ''' <summary>
        ''' Any Order added to this member would move it after NumeroElementos regardless of name,
        ''' because unnumbered members always come first.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property NumeroVotantes() As System.Nullable(Of Integer)
            Get
                Return Me.NumeroVotantesField
            End Get
            Set(value As System.Nullable(Of Integer))
                Me.NumeroVotantesField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One row of planned posts. All four members lack an Order, so the sequence is purely
    ''' alphabetical: Cargo, Carreira, Categoria, NrPostos. The comparison goes character by
    ''' character, so Cargo comes before Carreira because g sorts before r, and renaming any
    ''' property changes its position.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PostosTrabalhoPrevistos", [Namespace]:="sioe")>  _
    Public Class PostosTrabalhoPrevistos
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' The three text fields are stored as given. Nothing here requires any of them to be set,
        ''' and a Nothing string is written as a nil element.
        ''' </summary>
        Private CargoField As String

        Private CarreiraField As String

        Private CategoriaField As String

        ''' <summary>
        ''' Nullable(Of Long), so this row can say the number of posts is unknown, which the
        ''' NaoOcupados row below cannot.
        ''' </summary>
        Private NrPostosField As System.Nullable(Of Long)

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Cargo() As String
            Get
                Return Me.CargoField
            End Get
            Set(value As String)
                Me.CargoField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Carreira() As String
            Get
                Return Me.CarreiraField
            End Get
            Set(value As String)
                Me.CarreiraField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Categoria() As String
            Get
                Return Me.CategoriaField
            End Get
            Set(value As String)
                Me.CategoriaField = value
            End Set
        End Property

        ''' <summary>
        ''' Last in the alphabetical sequence because N sorts after the three C names.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property NrPostos() As System.Nullable(Of Long)
            Get
                Return Me.NrPostosField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.NrPostosField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One row of unfilled posts with a reason. Cargo, Carreira, Categoria and NrPostos are
    ''' unnumbered and sort alphabetically. Motivo has Order 4 and therefore comes last, although
    ''' alphabetically it would sort before NrPostos.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PostosTrabalhoNaoOcupados", [Namespace]:="sioe")>  _
    Public Class PostosTrabalhoNaoOcupados
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private CargoField As String

        Private CarreiraField As String

        Private CategoriaField As String

        ''' <summary>
        ''' Unlike the Previstos and MudancaSituacao rows, this is a plain Long. An unset instance
        ''' sends 0, and a missing element on read also leaves 0, so "no posts" and "not supplied"
        ''' look the same here.
        ''' </summary>
        Private NrPostosField As Long

        Private MotivoField As String

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Cargo() As String
            Get
                Return Me.CargoField
            End Get
            Set(value As String)
                Me.CargoField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Carreira() As String
            Get
                Return Me.CarreiraField
            End Get
            Set(value As String)
                Me.CarreiraField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Categoria() As String
            Get
                Return Me.CategoriaField
            End Get
            Set(value As String)
                Me.CategoriaField = value
            End Set
        End Property

        ''' <summary>
        ''' Always written because a Long cannot be Nothing; changing it to Nullable(Of Long) would
        ''' let it carry nil and change what the other side receives when it is unset.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property NrPostos() As Long
            Get
                Return Me.NrPostosField
            End Get
            Set(value As Long)
                Me.NrPostosField = value
            End Set
        End Property

        ''' <summary>
        ''' Order 4 places Motivo after every unnumbered member; with no Order it would sit between
        ''' Categoria and NrPostos.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>
        Public Property Motivo() As String
            Get
                Return Me.MotivoField
            End Get
            Set(value As String)
                Me.MotivoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One row recording a change in workers' situation. It has the same members and ordering as
    ''' PostosTrabalhoNaoOcupados, except that NrPostos here is Nullable(Of Long). The sequence is
    ''' Cargo, Carreira, Categoria, NrPostos, then Motivo at Order 4.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="MudancaSituacaoTrabalhadores", [Namespace]:="sioe")>  _
    Public Class MudancaSituacaoTrabalhadores
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private CargoField As String

        Private CarreiraField As String

        Private CategoriaField As String

        ''' <summary>
        ''' Nullable, so a row can leave the number of posts as Nothing and send it as nil, unlike
        ''' the Long field in PostosTrabalhoNaoOcupados.
        ''' </summary>
        Private NrPostosField As System.Nullable(Of Long)

        Private MotivoField As String

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Cargo() As String
            Get
                Return Me.CargoField
            End Get
            Set(value As String)
                Me.CargoField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Carreira() As String
            Get
                Return Me.CarreiraField
            End Get
            Set(value As String)
                Me.CarreiraField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Categoria() As String
            Get
                Return Me.CategoriaField
            End Get
            Set(value As String)
                Me.CategoriaField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property NrPostos() As System.Nullable(Of Long)
            Get
                Return Me.NrPostosField
            End Get
            Set(value As System.Nullable(Of Long))
                Me.NrPostosField = value
            End Set
        End Property

        ''' <summary>
        ''' Same placement rule as in the NaoOcupados row: Order 4 moves Motivo behind NrPostos
        ''' despite the alphabetical sort.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>
        Public Property Motivo() As String
            Get
                Return Me.MotivoField
            End Get
            Set(value As String)
                Me.MotivoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One row giving an hours figure per post. All four members are unnumbered, so they are
    ''' written alphabetically: Cargo, Carreira, Categoria, NrHoras.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PotencialMaximoAnual", [Namespace]:="sioe")>  _
    Public Class PotencialMaximoAnual
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private CargoField As String

        Private CarreiraField As String

        Private CategoriaField As String

        ''' <summary>
        ''' A plain Decimal, so an unset row sends 0 hours, and a value missing on read also becomes
        ''' 0. This cannot be told apart from a real zero.
        ''' </summary>
        Private NrHorasField As Decimal

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Cargo() As String
            Get
                Return Me.CargoField
            End Get
            Set(value As String)
                Me.CargoField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Carreira() As String
            Get
                Return Me.CarreiraField
            End Get
            Set(value As String)
                Me.CarreiraField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Categoria() As String
            Get
                Return Me.CategoriaField
            End Get
            Set(value As String)
                Me.CategoriaField = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal keeps fractional hours such as 1642.5 exactly, with none of the rounding of
        ''' Double.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property NrHoras() As Decimal
            Get
                Return Me.NrHorasField
            End Get
            Set(value As Decimal)
                Me.NrHorasField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One row of absence hours per post and absence reason. The four text members have no Order
    ''' and are written alphabetically: Cargo, Carreira, Categoria, MotivoAusencia. The four hour
    ''' members follow at Order 4 to 7. The Orders also override the names: alphabetically the
    ''' NaoRemuneradas pair would come before the Remuneradas pair, but 4 and 5 put the paid-hours
    ''' members first.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="HorasNaoTrabalhadas", [Namespace]:="sioe")>  _
    Public Class HorasNaoTrabalhadas
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject

        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        Private CargoField As String

        Private CarreiraField As String

        Private CategoriaField As String

        ''' <summary>
        ''' Sorted after the three C names, so it is the last of the unnumbered members and sits
        ''' directly before the paid-hours members.
        ''' </summary>
        Private MotivoAusenciaField As String

        ''' <summary>
        ''' All four hour fields are plain Decimal, so each unset value is sent as 0. No total
        ''' across men, women, paid and unpaid is stored or checked.
        ''' </summary>
        Private HorasAusenciaRemuneradasHomensField As Decimal

        Private HorasAusenciaRemuneradasMulheresField As Decimal

        Private HorasAusenciaNaoRemuneradasHomensField As Decimal

        Private HorasAusenciaNaoRemuneradasMulheresField As Decimal

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Cargo() As String
            Get
                Return Me.CargoField
            End Get
            Set(value As String)
                Me.CargoField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Carreira() As String
            Get
                Return Me.CarreiraField
            End Get
            Set(value As String)
                Me.CarreiraField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Categoria() As String
            Get
                Return Me.CategoriaField
            End Get
            Set(value As String)
                Me.CategoriaField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property MotivoAusencia() As String
            Get
                Return Me.MotivoAusenciaField
            End Get
            Set(value As String)
                Me.MotivoAusenciaField = value
            End Set
        End Property

        ''' <summary>
        ''' Order 4 makes this the first hours element; by name alone it would fall behind the two
        ''' NaoRemuneradas members.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>
        Public Property HorasAusenciaRemuneradasHomens() As Decimal
            Get
                Return Me.HorasAusenciaRemuneradasHomensField
            End Get
            Set(value As Decimal)
                Me.HorasAusenciaRemuneradasHomensField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>
        Public Property HorasAusenciaRemuneradasMulheres() As Decimal
            Get
                Return Me.HorasAusenciaRemuneradasMulheresField
            End Get
            Set(value As Decimal)
                Me.HorasAusenciaRemuneradasMulheresField = value
            End Set
        End Property

        ''' <summary>
        ''' Order 6 puts the unpaid pair after the paid pair, giving the sequence RemuneradasHomens,
        ''' RemuneradasMulheres, NaoRemuneradasHomens, NaoRemuneradasMulheres.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>
        Public Property HorasAusenciaNaoRemuneradasHomens() As Decimal
            Get
                Return Me.HorasAusenciaNaoRemuneradasHomensField
            End Get
            Set(value As Decimal)
                Me.HorasAusenciaNaoRemuneradasHomensField = value
            End Set
        End Property

        ''' <summary>
        ''' Highest Order in the class, so unpaid hours for women are always written last, and a
        ''' reader following the contract expects them there.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>
        Public Property HorasAusenciaNaoRemuneradasMulheres() As Decimal
            Get
                Return Me.HorasAusenciaNaoRemuneradasMulheresField
            End Get
            Set(value As Decimal)
                Me.HorasAusenciaNaoRemuneradasMulheresField = value
            End Set
        End Property
    End Class

End Namespace
