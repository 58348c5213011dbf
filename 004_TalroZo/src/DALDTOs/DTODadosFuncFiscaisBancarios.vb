Namespace DALDTOs
''' <summary>
''' A staff member's tax and bank data as the staff record edits it: NIF, bank codes, IRS household and
''' rate, the deductions' employer parts, the meal-allowance weekdays, the second currency's account and
''' the IRS reliefs.
''' </summary>
Public Class DTODadosFuncFiscaisBancarios

    ''' <summary>
    ''' No property in this class is validated. All setters are auto-implemented and public, so
    ''' strings may be Nothing, counts may be negative, rates are unbounded, and any value can be
    ''' changed after construction.
    ''' </summary>
    Public Property NumContribuinte As String
    Public Property NIB As String
    Public Property IBAN As String
    Public Property Codigo_SWIFT As String
    Public Property AbonadoPorEstaEscola As Boolean
    Public Property DeclaranteDeficiente As Boolean
    Public Property TotalDependentes As Integer
    Public Property DependentesDeficientes As Integer
    Public Property TitularesIRS As Integer
    ''' <summary>
    ''' TaxaIRS is a Double that is neither rounded nor range-checked, so the value is kept on
    ''' whatever scale the caller supplies.
    ''' </summary>
    Public Property TaxaIRS As Double
    Public Property Isento_IRS As Boolean
    Public Property TipoRendimento_IRS As String
    Public Property Desconta_SS As Boolean
    Public Property DescontoEntidade_CGA As Double
    Public Property DescontoEntidade_SS As Double
    Public Property NumeroSS_DescontaCGA As String
    Public Property DTO_SubRefDiasSemana As DTOPessoalDiasSemanaSubRef
    ''' <summary>
    ''' VB gives each auto-implemented property a hidden backing field named with a leading
    ''' underscore. A plain property such as IBANMultiMoeda would therefore get the field
    ''' _IBANMultiMoeda, which clashes with this property's name and would not compile.
    ''' </summary>
    Public Property _IBANMultiMoeda As String
    Public Property _BICSWIFTMultiMoeda As String
    Public Property _NIFMultiMoeda As String
    Public Property _SFNDuodecimos As Boolean
    Public Property _RecebeSubFeriasEmMultiMoeda As Boolean
    Public Property _RecebeSubNatalEmMultiMoeda As Boolean
    Public Property _IRSArt12A As Boolean
    Public Property _IRSReduzTaxaCreditoHabit As Boolean
    Public Property _IRSReducaoJovem As Boolean
    Public Property _IRSReducaoJovemValor As Double
    Public Property _IRSAdicionalParcAbater As Double
    Public Property _ConjugueDeficiente As Boolean
    Public Property _TipoVencimentoMultimoeda As String
    Public Property _VencimentoBaseParaVencExtra As Double
    ''' <summary>
    ''' This count is nullable, unlike the others. Nothing means no degree was given, which is
    ''' different from 0, so readers must test HasValue before reading Value.
    ''' </summary>
    Public Property _GrauIncapacidade As Integer?
    Public Property _TabelaOrigemIRS As Integer

    ''' <summary>
    ''' This is the only constructor, so VB generates no parameterless one and every instance needs
    ''' all 33 arguments in this order. Several neighbouring parameters share a type: the six
    ''' Booleans from SFNDuodecimos to IRSReducaoJovem, the two Double employer parts, and the three
    ''' Integer counts. Swapping two of them still compiles and silently fills the wrong properties.
    ''' </summary>
    Public Sub New(ByVal NumContribuinte As String, ByVal NIB As String, ByVal IBAN As String, ByVal CodigoSWIFT As String, ByVal AbonadoPorEstaEscola As Boolean, ByVal DeclaranteDeficiente As Boolean, ByVal TotalDependentes As Integer, ByVal DependentesDeficientes As Integer, ByVal TitularesIRS As Integer, ByVal TaxaIRS As Double, ByVal IsentoIRS As Boolean, ByVal TipoRendimentoIRS As String, ByVal DescontaSS As Boolean, ByVal DescontoEntidadeCGA As Double, ByVal DescontoEntidadeSS As Double, ByVal NumeroSSDescontaCGA As String, ByVal DTOSubRefDiasSemana As DTOPessoalDiasSemanaSubRef, ByVal IBANMultiMoeda As String, ByVal BICSWIFTMultiMoeda As String, ByVal NIFMultiMoeda As String, ByVal SFNDuodecimos As Boolean, ByVal RecebeSubFeriasEmMultiMoeda As Boolean, ByVal RecebeSubNatalEmMultiMoeda As Boolean, ByVal IRSArt12A As Boolean, ByVal IRSReduzTaxaCreditoHabit As Boolean, ByVal IRSReducaoJovem As Boolean, ByVal IRSReducaoJovemValor As Double, ByVal IRSAdicionalParcAbater As Double, ByVal ConjugueDeficiente As Boolean, ByVal TipoVencimentoMultimoeda As String, ByVal VencimentoBaseParaVencExtra As Double, ByVal GrauIncapacidade As Integer?, ByVal TabelaOrigemIRS As Integer)
        ' Me. is required on these assignments. Most parameters share their property's name, and
        ' VB ignores case, so without Me. the parameter would be assigned to itself and the
        ' property would keep its default.
        Me.NumContribuinte = NumContribuinte
        Me.NIB = NIB
        Me.IBAN = IBAN
        ' Some parameters drop their property's underscore (CodigoSWIFT, IsentoIRS,
        ' TipoRendimentoIRS, DescontaSS and the rest). If a property or parameter is renamed, the
        ' pairing on these lines has to be matched by hand.
        Me.Codigo_SWIFT = CodigoSWIFT
        Me.AbonadoPorEstaEscola = AbonadoPorEstaEscola
        Me.DeclaranteDeficiente = DeclaranteDeficiente
        Me.TotalDependentes = TotalDependentes
        Me.DependentesDeficientes = DependentesDeficientes
        Me.TitularesIRS = TitularesIRS
        Me.TaxaIRS = TaxaIRS
        Me.Isento_IRS = IsentoIRS
        Me.TipoRendimento_IRS = TipoRendimentoIRS
        Me.Desconta_SS = DescontaSS
        Me.DescontoEntidade_CGA = DescontoEntidadeCGA
        Me.DescontoEntidade_SS = DescontoEntidadeSS
        Me.NumeroSS_DescontaCGA = NumeroSSDescontaCGA
        Me.DTO_SubRefDiasSemana = DTOSubRefDiasSemana
        Me._IBANMultiMoeda = IBANMultiMoeda
        Me._BICSWIFTMultiMoeda = BICSWIFTMultiMoeda
        Me._NIFMultiMoeda = NIFMultiMoeda
        Me._SFNDuodecimos = SFNDuodecimos
        Me._RecebeSubFeriasEmMultiMoeda = RecebeSubFeriasEmMultiMoeda
        Me._RecebeSubNatalEmMultiMoeda = RecebeSubNatalEmMultiMoeda
        Me._IRSArt12A = IRSArt12A
        Me._IRSReduzTaxaCreditoHabit = IRSReduzTaxaCreditoHabit
        Me._IRSReducaoJovem = IRSReducaoJovem
        Me._IRSReducaoJovemValor = IRSReducaoJovemValor
        Me._IRSAdicionalParcAbater = IRSAdicionalParcAbater
        Me._ConjugueDeficiente = ConjugueDeficiente
        Me._TipoVencimentoMultimoeda = TipoVencimentoMultimoeda
        Me._VencimentoBaseParaVencExtra = VencimentoBaseParaVencExtra
        ' Nothing passed for GrauIncapacidade stays Nothing. A plain Integer argument converts
        ' implicitly to Integer?.
        Me._GrauIncapacidade = GrauIncapacidade
        Me._TabelaOrigemIRS = TabelaOrigemIRS
    End Sub

End Class

End Namespace
