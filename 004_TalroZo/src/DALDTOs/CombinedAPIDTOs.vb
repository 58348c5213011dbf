' Defines plain data carriers for records tied to a staff member: descendants, deductions,
' family-subsidy figures, weekday flags, positions held, absences within a service period, absence
' authorisations, per-month parentality values, and training actions with their hours per Escalao.
' Each class only stores values. A positional constructor copies every argument into a member, and
' the properties read and write those members with no validation, conversion or computation. Links
' between records are plain Integer keys (the PK_ and FK_ members), so any joining, for example
' from a DTOPessoalTempoServFaltas to its service period through FK_PessoalTempoServico, is left
' to calling code. No class declares a parameterless constructor, so every instance has to be
' built by passing all of its values at once.
Namespace DALDTOs
    ''' <summary>
    ''' Holds one descendant linked to a staff record through FK_Pessoal. The constructor takes
    ''' eight values in field order, so swapping two adjacent arguments of the same type, such as
    ''' the two trailing Booleans, still compiles and stores each value in the other member.
    ''' </summary>
    Public Class DTOPessoalDescendentes
        Private _PK_PessoalDescendentes As Integer
        Private _FK_Pessoal As Integer

        Private _Nome_Descendente As String
        Private _Sexo_Descendente As String
        ''' <summary>
        ''' The birth date is kept as text with no parsing, so its format is whatever the producer
        ''' wrote. Any comparison or sorting done on it compares strings, and Nothing or an empty
        ''' string is accepted.
        ''' </summary>
        Private _Data_Nascimento As String
        ''' <summary>
        ''' The age is stored, not derived from _Data_Nascimento. The two are set independently, and
        ''' nothing here keeps them consistent when one of them changes.
        ''' </summary>
        Private _Idade_Filho As Integer
        Private _Abono_Familia As Boolean
        Private _Filho_Deficiente As Boolean

        ''' <summary>
        ''' Accepts any Integer, including 0 or negative values; the class gives no value special
        ''' meaning.
        ''' </summary>
        Public Property PK_PessoalDescendentes() As Integer
            Get
                Return _PK_PessoalDescendentes
            End Get
            Set(ByVal value As Integer)
                _PK_PessoalDescendentes = value
            End Set
        End Property

        Public Property FK_Pessoal() As Integer
            Get
                Return _FK_Pessoal
            End Get
            Set(ByVal value As Integer)
                _FK_Pessoal = value
            End Set
        End Property

        Public Property Nome_Descendente() As String
            Get
                Return _Nome_Descendente
            End Get
            Set(ByVal value As String)
                _Nome_Descendente = value
            End Set
        End Property

        Public Property Sexo_Descendente() As String
            Get
                Return _Sexo_Descendente
            End Get
            Set(ByVal value As String)
                _Sexo_Descendente = value
            End Set
        End Property


        Public Property Data_Nascimento() As String
            Get
                Return _Data_Nascimento
            End Get
            Set(ByVal value As String)
                _Data_Nascimento = value
            End Set
        End Property

        Public Property Idade_Filho() As Integer
            Get
                Return _Idade_Filho
            End Get
            Set(ByVal value As Integer)
                _Idade_Filho = value
            End Set
        End Property

        Public Property Abono_Familia() As Boolean
            Get
                Return _Abono_Familia
            End Get
            Set(ByVal value As Boolean)
                _Abono_Familia = value
            End Set
        End Property

        Public Property Filho_Deficiente() As Boolean
            Get
                Return _Filho_Deficiente
            End Get
            Set(ByVal value As Boolean)
                _Filho_Deficiente = value
            End Set
        End Property

        ''' <summary>
        ''' Parameter names drop the underscores of the members (PKPessoalDescendentes goes to
        ''' _PK_PessoalDescendentes). Every argument is stored as given, and Nothing is accepted for
        ''' the String members.
        ''' </summary>
        Public Sub New(ByVal PKPessoalDescendentes As Integer, ByVal FKPessoal As Integer, ByVal NomeDescendente As String, ByVal SexoDescendente As String, ByVal DataNascimento As String, ByVal IdadeFilho As Integer, ByVal AbonoFamilia As Boolean, ByVal FilhoDeficiente As Boolean)
            _PK_PessoalDescendentes = PKPessoalDescendentes
            _FK_Pessoal = FKPessoal
            _Nome_Descendente = NomeDescendente
            _Sexo_Descendente = SexoDescendente
            _Data_Nascimento = DataNascimento
            _Idade_Filho = IdadeFilho
            _Abono_Familia = AbonoFamilia
            _Filho_Deficiente = FilhoDeficiente
        End Sub
    End Class


    ''' <summary>
    ''' Holds a deduction assigned to a staff member. It combines keys (FK_Pessoal, FK_Desconto,
    ''' FK_TaxaSS) with descriptive text copied alongside them, so AbreviaturaDesconto and
    ''' DescricaoDesconto are snapshots that are not refreshed from whatever FK_Desconto refers to.
    ''' </summary>
    Public Class DTOPessoalDescontos
        Private _PK_PessoalDesconto As Integer
        Private _FK_Pessoal As Integer
        Private _FK_Desconto As Integer
        ''' <summary>
        ''' The Integer is stored exactly as given. Nothing in this class restricts it to the values
        ''' listed in the note.
        ''' </summary>
        Private _Tipo_Desconto As Integer  'A-0 B-1 C-2 D-3 <- de 1 a 4

        Private _AbreviaturaDesconto As String
        Private _DescricaoDesconto As String
        Private _NumBeneficiario As String
        Private _FK_TaxaSS As Integer
        Private _ADSE_Obrigatotria As Boolean
        ''' <summary>
        ''' This is a single Double with no unit attached. The class never consults
        ''' _Tipo_ValorPercentagem, so reading it as an amount or as a percentage happens in calling
        ''' code, which must read both members together.
        ''' </summary>
        Private _Valor_Percentagem As Double
        ''' <summary>
        ''' The limit date is free text, with the same lack of parsing as the other date members. An
        ''' empty string or Nothing is stored unchanged.
        ''' </summary>
        Private _Data_Limite As String
        ''' <summary>
        ''' This is a String rather than an enum, so any text, including lowercase or unexpected
        ''' letters, is accepted as is.
        ''' </summary>
        Private _Tipo_ValorPercentagem As String  'A-Valor B-Percentagem
        ''' <summary>
        ''' These four members are public auto-implemented properties despite the underscore prefix
        ''' that the private fields use. VB gives each one a hidden backing field with one more
        ''' underscore (for example __RecebeMultiMoeda), and callers reach them as
        ''' instance._RecebeMultiMoeda.
        ''' </summary>
        Public Property _RecebeMultiMoeda As Boolean
        ''' <summary>
        ''' Stored independently of _RecebeMultiMoeda, so a nonzero amount with the flag set to
        ''' False is accepted and kept.
        ''' </summary>
        Public Property _ValorMultiMoeda As Double
        Public Property _ObservacoesDesconto As String
        ''' <summary>
        ''' Holds a reference to an object of another namespace's type. It may be Nothing, since no
        ''' check is made.
        ''' </summary>
        Public Property _DescontoPenhoraDetalhes As DALDTOsPESSOAL.DTOPessoalPenhora

        Public Property PK_PessoalDesconto() As Integer
            Get
                Return _PK_PessoalDesconto
            End Get
            Set(ByVal value As Integer)
                _PK_PessoalDesconto = value
            End Set
        End Property

        Public Property FK_Pessoal() As Integer
            Get
                Return _FK_Pessoal
            End Get
            Set(ByVal value As Integer)
                _FK_Pessoal = value
            End Set
        End Property

        Public Property FK_Desconto() As Integer
            Get
                Return _FK_Desconto
            End Get
            Set(ByVal value As Integer)
                _FK_Desconto = value
            End Set
        End Property

        Public Property Tipo_Desconto() As Integer
            Get
                Return _Tipo_Desconto
            End Get
            Set(ByVal value As Integer)
                _Tipo_Desconto = value
            End Set
        End Property

        Public Property AbreviaturaDesconto() As String
            Get
                Return _AbreviaturaDesconto
            End Get
            Set(ByVal value As String)
                _AbreviaturaDesconto = value
            End Set
        End Property

        Public Property DescricaoDesconto() As String
            Get
                Return _DescricaoDesconto
            End Get
            Set(ByVal value As String)
                _DescricaoDesconto = value
            End Set
        End Property

        Public Property NumBeneficiario() As String
            Get
                Return _NumBeneficiario
            End Get
            Set(ByVal value As String)
                _NumBeneficiario = value
            End Set
        End Property

        Public Property FK_TaxaSS() As Integer
            Get
                Return _FK_TaxaSS
            End Get
            Set(ByVal value As Integer)
                _FK_TaxaSS = value
            End Set
        End Property

        ''' <summary>
        ''' The public name ADSE_Obrigatoria and its field _ADSE_Obrigatotria are spelled
        ''' differently. A search for one spelling will miss the other, and callers only ever see
        ''' the property name.
        ''' </summary>
        Public Property ADSE_Obrigatoria() As Boolean
            Get
                Return _ADSE_Obrigatotria
            End Get
            Set(ByVal value As Boolean)
                _ADSE_Obrigatotria = value
            End Set
        End Property

        Public Property Valor_Percentagem() As Double
            Get
                Return _Valor_Percentagem
            End Get
            Set(ByVal value As Double)
                _Valor_Percentagem = value
            End Set
        End Property

        Public Property Data_Limite() As String
            Get
                Return _Data_Limite
            End Get
            Set(ByVal value As String)
                _Data_Limite = value
            End Set
        End Property

        Public Property Tipo_ValorPercentagem() As String
            Get
                Return _Tipo_ValorPercentagem
            End Get
            Set(ByVal value As String)
                _Tipo_ValorPercentagem = value
            End Set
        End Property

        ''' <summary>
        ''' The parameters do not map one to one by name. AbrevDesconto fills _AbreviaturaDesconto
        ''' and NomeDesconto fills _DescricaoDesconto, while the last four arguments go to the
        ''' public auto-properties through Me.
        ''' </summary>
        Public Sub New(ByVal PKPessoalDesconto As Integer, ByVal FKPessoal As Integer, ByVal FKDesconto As Integer, ByVal TipoDesconto As Integer,
                       ByVal AbrevDesconto As String, ByVal NomeDesconto As String, ByVal NumeroBeneficiario As String,
                       ByVal FKTaxaSS As Integer, ByVal ADSEObrigatotria As Boolean,
                       ByVal ValorPercentagem As Double, ByVal DataLimite As String, ByVal TipoValorPercentagem As String,
                       ByVal RecebeMultiMoeda As Boolean,
                       ByVal ValorMultiMoeda As Double, ByVal ObservacoesDesconto As String, ByVal DescontoPenhoraDetalhes As DALDTOsPESSOAL.DTOPessoalPenhora)
            _PK_PessoalDesconto = PKPessoalDesconto
            _FK_Pessoal = FKPessoal
            _FK_Desconto = FKDesconto
            _Tipo_Desconto = TipoDesconto
            _AbreviaturaDesconto = AbrevDesconto
            _DescricaoDesconto = NomeDesconto
            _NumBeneficiario = NumeroBeneficiario
            _FK_TaxaSS = FKTaxaSS
            _ADSE_Obrigatotria = ADSEObrigatotria
            _Valor_Percentagem = ValorPercentagem
            _Data_Limite = DataLimite
            _Tipo_ValorPercentagem = TipoValorPercentagem
            Me._RecebeMultiMoeda = RecebeMultiMoeda
            Me._ValorMultiMoeda = ValorMultiMoeda
            Me._ObservacoesDesconto = ObservacoesDesconto
            ' Only the reference is assigned. The caller's variable and this DTO point at the same
            ' penhora object, so later changes made through either one are seen through both.
            Me._DescontoPenhoraDetalhes = DescontoPenhoraDetalhes
        End Sub
    End Class

    ''' <summary>
    ''' Holds family-subsidy figures for one staff member in one Ano_Civil. The two incomes are
    ''' stored Doubles and Escalao_Subsidio is free text. No code here maps an income to an Escalao,
    ''' so the producer must supply all three already consistent.
    ''' </summary>
    Public Class DTOPessoalSubsidioFamiliar
        Private _PK_PessoalSubsidioFamiliar As Integer
        Private _FK_Pessoal As Integer
        ''' <summary>
        ''' A plain Integer with no range check; 0 is accepted like any other year value.
        ''' </summary>
        Private _Ano_Civil As Integer
        Private _Rendimento_Agregado As Double
        Private _Rendimento_Escalao As Double
        Private _Escalao_Subsidio As String
        ''' <summary>
        ''' The two flags at the end are independent Booleans, and every combination, including both
        ''' True, is stored as given.
        ''' </summary>
        Private _Regime_Monoparental As Boolean
        Private _Situacao_Gravidez As Boolean

        Public Property PK_PessoalSubsidioFamiliar() As Integer
            Get
                Return _PK_PessoalSubsidioFamiliar
            End Get
            Set(ByVal value As Integer)
                _PK_PessoalSubsidioFamiliar = value
            End Set
        End Property

        Public Property FK_Pessoal() As Integer
            Get
                Return _FK_Pessoal
            End Get
            Set(ByVal value As Integer)
                _FK_Pessoal = value
            End Set
        End Property

        Public Property Ano_Civil() As Integer
            Get
                Return _Ano_Civil
            End Get
            Set(ByVal value As Integer)
                _Ano_Civil = value
            End Set
        End Property

        Public Property Rendimento_Agregado() As Double
            Get
                Return _Rendimento_Agregado
            End Get
            Set(ByVal value As Double)
                _Rendimento_Agregado = value
            End Set
        End Property

        Public Property Rendimento_Escalao() As Double
            Get
                Return _Rendimento_Escalao
            End Get
            Set(ByVal value As Double)
                _Rendimento_Escalao = value
            End Set
        End Property

        Public Property Escalao_Subsidio() As String
            Get
                Return _Escalao_Subsidio
            End Get
            Set(ByVal value As String)
                _Escalao_Subsidio = value
            End Set
        End Property

        Public Property Regime_Monoparental() As Boolean
            Get
                Return _Regime_Monoparental
            End Get
            Set(ByVal value As Boolean)
                _Regime_Monoparental = value
            End Set
        End Property

        Public Property Situacao_Gravidez() As Boolean
            Get
                Return _Situacao_Gravidez
            End Get
            Set(ByVal value As Boolean)
                _Situacao_Gravidez = value
            End Set
        End Property

        Public Sub New(ByVal PKPessoalSubsidioFamiliar As Integer, ByVal FKPessoal As Integer, ByVal AnoCivil As Integer, ByVal RendimentoAgregado As Double,
                       ByVal RendimentoEscalao As Double, ByVal EscalaoSubsidio As String, ByVal RegimeMonoparental As Boolean,
                       ByVal SituacaoGravidez As Boolean)
            _PK_PessoalSubsidioFamiliar = PKPessoalSubsidioFamiliar
            _FK_Pessoal = FKPessoal
            _Ano_Civil = AnoCivil
            _Rendimento_Agregado = RendimentoAgregado
            _Rendimento_Escalao = RendimentoEscalao
            _Escalao_Subsidio = EscalaoSubsidio
            _Regime_Monoparental = RegimeMonoparental
            _Situacao_Gravidez = SituacaoGravidez
        End Sub
    End Class

    ''' <summary>
    ''' Holds five independent day flags plus two multi-currency values, identified only by
    ''' PK_PessoalDiasSubRef. Unlike the other classes it has no FK_Pessoal, so the owning record
    ''' must be tracked by the caller. All five flags False is a valid state here.
    ''' </summary>
    Public Class DTOPessoalDiasSemanaSubRef
        Private _PK_PessoalDiasSubRef As Integer

        Private _Recebe_Segunda As Boolean
        Private _Recebe_Terca As Boolean
        Private _Recebe_Quarta As Boolean
        Private _Recebe_Quinta As Boolean
        Private _Recebe_Sexta As Boolean

        ''' <summary>
        ''' These are public auto-properties with a leading underscore, built the same way as the
        ''' pair in DTOPessoalDescontos. Their names match those members, but the two classes share
        ''' nothing.
        ''' </summary>
        Public Property _RecebeMultiMoeda As Boolean
        Public Property _ValorMultiMoeda As Double

        Public Property PK_PessoalDiasSubRef() As Integer
            Get
                Return _PK_PessoalDiasSubRef
            End Get
            Set(ByVal value As Integer)
                _PK_PessoalDiasSubRef = value
            End Set
        End Property

        Public Property Recebe_Segunda() As Boolean
            Get
                Return _Recebe_Segunda
            End Get
            Set(ByVal value As Boolean)
                _Recebe_Segunda = value
            End Set
        End Property

        Public Property Recebe_Terca() As Boolean
            Get
                Return _Recebe_Terca
            End Get
            Set(ByVal value As Boolean)
                _Recebe_Terca = value
            End Set
        End Property

        Public Property Recebe_Quarta() As Boolean
            Get
                Return _Recebe_Quarta
            End Get
            Set(ByVal value As Boolean)
                _Recebe_Quarta = value
            End Set
        End Property

        Public Property Recebe_Quinta() As Boolean
            Get
                Return _Recebe_Quinta
            End Get
            Set(ByVal value As Boolean)
                _Recebe_Quinta = value
            End Set
        End Property

        Public Property Recebe_Sexta() As Boolean
            Get
                Return _Recebe_Sexta
            End Get
            Set(ByVal value As Boolean)
                _Recebe_Sexta = value
            End Set
        End Property

        ''' <summary>
        ''' Eight positional values: the key, the five day flags in declaration order, then the two
        ''' multi-currency values. A reordered day argument compiles silently because all five flags
        ''' are Boolean.
        ''' </summary>
        Public Sub New(ByVal PKPessoalDiasSubRef As Integer, ByVal RecebeSegunda As Boolean, ByVal RecebeTerca As Boolean, ByVal RecebeQuarta As Boolean, ByVal RecebeQuinta As Boolean,
                       ByVal RecebeSexta As Boolean, ByVal RecebeMultiMoeda As Boolean, ByVal ValorMultiMoeda As Double)
            _PK_PessoalDiasSubRef = PKPessoalDiasSubRef
            _Recebe_Segunda = RecebeSegunda
            _Recebe_Terca = RecebeTerca
            _Recebe_Quarta = RecebeQuarta
            _Recebe_Quinta = RecebeQuinta
            _Recebe_Sexta = RecebeSexta
            _RecebeMultiMoeda = RecebeMultiMoeda
            _ValorMultiMoeda = ValorMultiMoeda
        End Sub
    End Class

    ''' <summary>
    ''' Holds a position held by a staff member. It keeps both an Integer Ano_Civil and a String
    ''' Ano_Lectivo, and both are stored as given with no check that they agree. Nao_ECargo is kept
    ''' alongside FK_Cargo without affecting it, so a caller setting the flag must decide what
    ''' FK_Cargo then means.
    ''' </summary>
    Public Class DTOPessoalCargos
        Private _PK_PessoalCargo As Integer
        Private _FK_Pessoal As Integer
        Private _FK_Cargo As Integer
        Private _Nao_ECargo As Boolean
        Private _Ano_Civil As Integer
        Private _Ano_Lectivo As String
        Private _Cod_Cargo As String

        Private _Nome_Cargo As String
        ''' <summary>
        ''' Start and end dates are text. No check ensures that the start precedes the end, and an
        ''' empty or Nothing Data_Termo is accepted.
        ''' </summary>
        Private _Data_Inicio As String
        Private _Data_Termo As String
        ''' <summary>
        ''' Hours are Doubles, so fractional values such as 1.5 are kept exactly as passed.
        ''' _Reducao_CL is not subtracted from _Num_Horas anywhere in this class.
        ''' </summary>
        Private _Num_Horas As Double
        Private _Reducao_CL As Double

        Public Property PK_PessoalCargo() As Integer
            Get
                Return _PK_PessoalCargo
            End Get
            Set(ByVal value As Integer)
                _PK_PessoalCargo = value
            End Set
        End Property

        Public Property FK_Pessoal() As Integer
            Get
                Return _FK_Pessoal
            End Get
            Set(ByVal value As Integer)
                _FK_Pessoal = value
            End Set
        End Property

        Public Property FK_Cargo() As Integer
            Get
                Return _FK_Cargo
            End Get
            Set(ByVal value As Integer)
                _FK_Cargo = value
            End Set
        End Property

        Public Property Nao_ECargo() As Boolean
            Get
                Return _Nao_ECargo
            End Get
            Set(ByVal value As Boolean)
                _Nao_ECargo = value
            End Set
        End Property

        Public Property Ano_Civil() As Integer
            Get
                Return _Ano_Civil
            End Get
            Set(ByVal value As Integer)
                _Ano_Civil = value
            End Set
        End Property

        Public Property Ano_Lectivo() As String
            Get
                Return _Ano_Lectivo
            End Get
            Set(ByVal value As String)
                _Ano_Lectivo = value
            End Set
        End Property

        Public Property Cod_Cargo() As String
            Get
                Return _Cod_Cargo
            End Get
            Set(ByVal value As String)
                _Cod_Cargo = value
            End Set
        End Property

        Public Property Nome_Cargo() As String
            Get
                Return _Nome_Cargo
            End Get
            Set(ByVal value As String)
                _Nome_Cargo = value
            End Set
        End Property

        Public Property Data_Inicio() As String
            Get
                Return _Data_Inicio
            End Get
            Set(ByVal value As String)
                _Data_Inicio = value
            End Set
        End Property

        Public Property Data_Termo() As String
            Get
                Return _Data_Termo
            End Get
            Set(ByVal value As String)
                _Data_Termo = value
            End Set
        End Property

        Public Property Num_Horas() As Double
            Get
                Return _Num_Horas
            End Get
            Set(ByVal value As Double)
                _Num_Horas = value
            End Set
        End Property

        Public Property Reducao_CL() As Double
            Get
                Return _Reducao_CL
            End Get
            Set(ByVal value As Double)
                _Reducao_CL = value
            End Set
        End Property


        ''' <summary>
        ''' The last parameter is named HorasReducaoCL but fills _Reducao_CL. All other arguments
        ''' follow field order with the underscores dropped.
        ''' </summary>
        Public Sub New(ByVal PKPessoalCargo As Integer, ByVal FKPessoal As Integer, ByVal FKCargo As Integer, ByVal NaoECargo As Boolean, ByVal AnoCivil As Integer, ByVal AnoLectivo As String, ByVal CodCargo As String,
                       ByVal NomeCargo As String, ByVal DataInicio As String, ByVal DataTermo As String, ByVal NumHoras As Double, ByVal HorasReducaoCL As Double)
            _PK_PessoalCargo = PKPessoalCargo
            _FK_Pessoal = FKPessoal
            _FK_Cargo = FKCargo
            _Nao_ECargo = NaoECargo
            _Ano_Civil = AnoCivil
            _Ano_Lectivo = AnoLectivo
            _Cod_Cargo = CodCargo
            _Nome_Cargo = NomeCargo
            _Data_Inicio = DataInicio
            _Data_Termo = DataTermo
            _Num_Horas = NumHoras
            _Reducao_CL = HorasReducaoCL
        End Sub
    End Class

    ''' <summary>
    ''' Holds one absence line inside a service period, linked through FK_PessoalTempoServico rather
    ''' than FK_Pessoal. Reaching the staff member therefore takes an extra lookup in calling code.
    ''' </summary>
    Public Class DTOPessoalTempoServFaltas
        Private _PK_PessoalTempoServFaltas As Integer
        Private _FK_PessoalTempoServico As Integer
        Private _FK_Falta As Integer
        Private _Nome_Falta As String
        ''' <summary>
        ''' Days are Integers and Tempos are Doubles, and the Descontar_ pair mirrors that split. No
        ''' relation is enforced: Descontar_Dias 5 with Dias_Falta 3 is accepted, as are negative
        ''' values.
        ''' </summary>
        Private _Dias_Falta As Integer
        Private _Tempos_Falta As Double
        Private _Descontar_Dias As Integer
        Private _Descontar_Tempos As Double

        Public Property PK_PessoalTempoServFaltas() As Integer
            Get
                Return _PK_PessoalTempoServFaltas
            End Get
            Set(ByVal value As Integer)
                _PK_PessoalTempoServFaltas = value
            End Set
        End Property

        Public Property FK_PessoalTempoServico() As Integer
            Get
                Return _FK_PessoalTempoServico
            End Get
            Set(ByVal value As Integer)
                _FK_PessoalTempoServico = value
            End Set
        End Property

        Public Property FK_Falta() As Integer
            Get
                Return _FK_Falta
            End Get
            Set(ByVal value As Integer)
                _FK_Falta = value
            End Set
        End Property

        Public Property Nome_Falta() As String
            Get
                Return _Nome_Falta
            End Get
            Set(ByVal value As String)
                _Nome_Falta = value
            End Set
        End Property

        Public Property Dias_Falta() As Integer
            Get
                Return _Dias_Falta
            End Get
            Set(ByVal value As Integer)
                _Dias_Falta = value
            End Set
        End Property

        Public Property Tempos_Falta() As Double
            Get
                Return _Tempos_Falta
            End Get
            Set(ByVal value As Double)
                _Tempos_Falta = value
            End Set
        End Property

        Public Property Descontar_Dias() As Integer
            Get
                Return _Descontar_Dias
            End Get
            Set(ByVal value As Integer)
                _Descontar_Dias = value
            End Set
        End Property

        Public Property Descontar_Tempos() As Double
            Get
                Return _Descontar_Tempos
            End Get
            Set(ByVal value As Double)
                _Descontar_Tempos = value
            End Set
        End Property

        Public Sub New(ByVal PKPessoalTempoServFaltas As Integer, ByVal FKPessoalTempoServico As Integer, ByVal FKFalta As Integer,
                       ByVal NomeFalta As String, ByVal DiasFalta As Integer, ByVal TemposFalta As Double,
                       ByVal DescontarDias As Integer, ByVal DescontarTempos As Double)

            ' This is the only assignment in the file that goes through a property setter instead
            ' of the field. Today the setter just stores the value, so the result is the same, but
            ' any logic later added to that setter would run here and not for the other members.
            Me.PK_PessoalTempoServFaltas = PKPessoalTempoServFaltas
            _FK_PessoalTempoServico = FKPessoalTempoServico
            _FK_Falta = FKFalta
            _Nome_Falta = NomeFalta
            _Dias_Falta = DiasFalta
            _Tempos_Falta = TemposFalta
            _Descontar_Dias = DescontarDias
            _Descontar_Tempos = DescontarTempos
        End Sub
    End Class

    ''' <summary>
    ''' Holds a staff member with an absence-authorisation status. Pessoal_Docente is a String
    ''' rather than a Boolean, so its values are whatever text the producer supplies, and nothing
    ''' here tests them.
    ''' </summary>
    Public Class DTOPessoalFaltas
        Private _PK_Pessoal As Integer
        Private _Nome_Pessoal As String
        Private _Pessoal_Docente As String
        Private _Abreviatura_Autorizacao As String
        Private _Estado_Autorizacao As String

        Public Property PK_Pessoal() As Integer
            Get
                Return _PK_Pessoal
            End Get
            Set(ByVal value As Integer)
                _PK_Pessoal = value
            End Set
        End Property

        Public Property Nome_Pessoal() As String
            Get
                Return _Nome_Pessoal
            End Get
            Set(ByVal value As String)
                _Nome_Pessoal = value
            End Set
        End Property

        Public Property Pessoal_Docente() As String
            Get
                Return _Pessoal_Docente
            End Get
            Set(ByVal value As String)
                _Pessoal_Docente = value
            End Set
        End Property

        ''' <summary>
        ''' The property is spelled Abrevitura_Autorizacao while its field and constructor parameter
        ''' use Abreviatura. Code binding by property name must use the property's spelling.
        ''' </summary>
        Public Property Abrevitura_Autorizacao() As String
            Get
                Return _Abreviatura_Autorizacao
            End Get
            Set(ByVal value As String)
                _Abreviatura_Autorizacao = value
            End Set
        End Property

        Public Property Estado_Autorizacao() As String
            Get
                Return _Estado_Autorizacao
            End Get
            Set(ByVal value As String)
                _Estado_Autorizacao = value
            End Set
        End Property

        Public Sub New(ByVal PKPessoal As Integer, ByVal NomePessoal As String, ByVal PessoalDocente As String, ByVal AbreviaturaAutorizacao As String, ByVal EstadoAutorizacao As String)
            _PK_Pessoal = PKPessoal
            _Nome_Pessoal = NomePessoal
            _Pessoal_Docente = PessoalDocente
            _Abreviatura_Autorizacao = AbreviaturaAutorizacao
            _Estado_Autorizacao = EstadoAutorizacao
        End Sub
    End Class

    ''' <summary>
    ''' Holds one month's value within a parentality record. It links upward through
    ''' FK_VencimentoParentalidade and sideways through FK_VencimentoMes, and both are stored
    ''' unchecked.
    ''' </summary>
    Public Class DTOParentalidadeMeses
        Private _PK_ParentalidadeMes As Integer
        Private _FK_VencimentoParentalidade As Integer
        ''' <summary>
        ''' Numero_Mes and Nome_Mes are independent. Nothing keeps the number inside a month range
        ''' or makes it agree with the name.
        ''' </summary>
        Private _Numero_Mes As Integer
        Private _Nome_Mes As String
        Private _FK_VencimentoMes As Integer
        ''' <summary>
        ''' This is a plain Double. Nothing here totals the monthly values or ties them to the
        ''' parent record.
        ''' </summary>
        Private _Valor_Mes As Double

        Public Property PK_ParentalidadeMes() As Integer
            Get
                Return _PK_ParentalidadeMes
            End Get
            Set(ByVal value As Integer)
                _PK_ParentalidadeMes = value
            End Set
        End Property

        Public Property FK_VencimentoParentalidade() As Integer
            Get
                Return _FK_VencimentoParentalidade
            End Get
            Set(ByVal value As Integer)
                _FK_VencimentoParentalidade = value
            End Set
        End Property

        Public Property Numero_Mes() As Integer
            Get
                Return _Numero_Mes
            End Get
            Set(ByVal value As Integer)
                _Numero_Mes = value
            End Set
        End Property

        Public Property Nome_Mes() As String
            Get
                Return _Nome_Mes
            End Get
            Set(ByVal value As String)
                _Nome_Mes = value
            End Set
        End Property

        Public Property FK_VencimentoMes() As Integer
            Get
                Return _FK_VencimentoMes
            End Get
            Set(ByVal value As Integer)
                _FK_VencimentoMes = value
            End Set
        End Property

        Public Property Valor_Mes() As Double
            Get
                Return _Valor_Mes
            End Get
            Set(ByVal value As Double)
                _Valor_Mes = value
            End Set
        End Property

        Public Sub New(ByVal PKParentalidadeMes As Integer, ByVal FKVencimentoParentalidade As Integer, ByVal NumeroMes As Integer, ByVal NomeMes As String, ByVal FKVencimentoMes As Integer, ByVal ValorMes As Double)
            _PK_ParentalidadeMes = PKParentalidadeMes
            _FK_VencimentoParentalidade = FKVencimentoParentalidade
            _Numero_Mes = NumeroMes
            _Nome_Mes = NomeMes
            _FK_VencimentoMes = FKVencimentoMes
            _Valor_Mes = ValorMes
        End Sub
    End Class


    ''' <summary>
    ''' Holds one training action. Older members use private fields behind named properties, and
    ''' newer ones are public underscore auto-properties, so both access styles exist on the same
    ''' object.
    ''' </summary>
    Public Class DTOPessoalAccaoFormacao
        Private _PK_RegBioAccaoFormacao As Integer

        ''' <summary>
        ''' The year is a String, and the constructor fills it from a parameter named AnoLectivo.
        ''' </summary>
        Private _Ano As String
        Private _Formacao As String
        Private _Horas As Double
        Private _Observacoes As String
        Private _Creditos As Double

        ''' <summary>
        ''' The attachment list is held by reference and may be Nothing. The setter replaces the
        ''' reference without copying, so the caller and the DTO share the list's contents.
        ''' </summary>
        Private _Anexos_AccaoFormacao As List(Of DTODocumentoPessoalAccaoFormacao)

        Public Property PK_RegBioAccaoFormacao() As Integer
            Get
                Return _PK_RegBioAccaoFormacao
            End Get
            Set(ByVal value As Integer)
                _PK_RegBioAccaoFormacao = value
            End Set
        End Property

        Public Property Ano() As String
            Get
                Return _Ano
            End Get
            Set(ByVal value As String)
                _Ano = value
            End Set
        End Property

        Public Property Formacao() As String
            Get
                Return _Formacao
            End Get
            Set(ByVal value As String)
                _Formacao = value
            End Set
        End Property

        Public Property Horas() As Double
            Get
                Return _Horas
            End Get
            Set(ByVal value As Double)
                _Horas = value
            End Set
        End Property

        Public Property Observacoes() As String
            Get
                Return _Observacoes
            End Get
            Set(ByVal value As String)
                _Observacoes = value
            End Set
        End Property

        Public Property Creditos() As Double
            Get
                Return _Creditos
            End Get
            Set(ByVal value As Double)
                _Creditos = value
            End Set
        End Property

        Public Property Anexos_AccaoFormacao As List(Of DTODocumentoPessoalAccaoFormacao)
            Get
                Return _Anexos_AccaoFormacao
            End Get
            Set(value As List(Of DTODocumentoPessoalAccaoFormacao))
                _Anexos_AccaoFormacao = value
            End Set
        End Property

        ''' <summary>
        ''' These are auto-properties assigned directly in the constructor. Their dates are text,
        ''' like the other date members in this file.
        ''' </summary>
        Public Property _Instituicao As String
        Public Property _DataInicio As String
        Public Property _DataTermo As String

        Public Property _Classificacao As String

        ''' <summary>
        ''' The two article flags are independent Booleans, and every combination is stored as
        ''' given.
        ''' </summary>
        Public Property _Artigo8 As Boolean
        Public Property _Artigo9 As Boolean
        ''' <summary>
        ''' Stored separately from _Horas and never computed from it or from the Escalao entries.
        ''' The producer is responsible for keeping it consistent.
        ''' </summary>
        Public Property _NumHorasPorUtilizar As Double
        Public Property _OrigemRegistoIGEFE As Boolean

        ''' <summary>
        ''' Holds hours split by Escalao, stored by reference and possibly Nothing. The entries are
        ''' not summed or compared with _Horas. For example, entries of 10 and 15 hours sit beside a
        ''' _Horas of 30 without any complaint.
        ''' </summary>
        Public Property _ListaEscaloes As List(Of DTOPessoalAcaoFormHorasEscalao)

        ''' <summary>
        ''' Sixteen positional values. AnoLectivo, DescricaoFormacao, HorasFormacao,
        ''' ObservacoesFormacao and CreditosFormacao fill _Ano, _Formacao, _Horas, _Observacoes and
        ''' _Creditos. The rest map by name onto the auto-properties, whose names add a leading
        ''' underscore.
        ''' </summary>
        Public Sub New(ByVal PKRegBioAccaoFormacao As Integer, ByVal AnoLectivo As String, ByVal DescricaoFormacao As String, ByVal HorasFormacao As Double, ByVal ObservacoesFormacao As String,
                       ByVal CreditosFormacao As Double, ByVal AnexosAccaoFormacao As List(Of DTODocumentoPessoalAccaoFormacao), ByVal Instituicao As String, ByVal DataInicio As String, ByVal DataTermo As String,
                       ByVal Classificacao As String, ByVal Artigo8 As Boolean, ByVal Artigo9 As Boolean, ByVal NumHorasPorUtilizar As Double, ByVal OrigemRegistoIGEFE As Boolean, ByVal ListaEscaloes As List(Of DTOPessoalAcaoFormHorasEscalao))
            _PK_RegBioAccaoFormacao = PKRegBioAccaoFormacao
            _Ano = AnoLectivo
            _Formacao = DescricaoFormacao
            _Horas = HorasFormacao
            _Observacoes = ObservacoesFormacao
            _Creditos = CreditosFormacao
            ' Both lists in this constructor are assigned by reference, so adding to or clearing
            ' the caller's list afterwards changes what this DTO exposes.
            _Anexos_AccaoFormacao = AnexosAccaoFormacao

            _Instituicao = Instituicao
            _DataInicio = DataInicio
            _DataTermo = DataTermo
            _Classificacao = Classificacao
            _Artigo8 = Artigo8
            _Artigo9 = Artigo9
            _NumHorasPorUtilizar = NumHorasPorUtilizar
            _OrigemRegistoIGEFE = OrigemRegistoIGEFE
            _ListaEscaloes = ListaEscaloes
        End Sub
    End Class

    ''' <summary>
    ''' Holds one Escalao and its hours for a training action. It carries no key back to its parent,
    ''' so it belongs to a training action only by being placed in that action's _ListaEscaloes.
    ''' </summary>
    Public Class DTOPessoalAcaoFormHorasEscalao
        Public Property _PKPessoalAcaoFormacaoHorasEscalao As Integer
        Public Property _Escalao As String
        Public Property _Horas As Double

        ''' <summary>
        ''' Stores the three arguments unchanged. Escalao may be any text, including Nothing, and
        ''' Horas may be zero or negative.
        ''' </summary>
        Public Sub New(ByVal PKPessoalAcaoFormacaoHorasEscalao As Integer, ByVal Escalao As String, ByVal Horas As Double)
            _PKPessoalAcaoFormacaoHorasEscalao = PKPessoalAcaoFormacaoHorasEscalao
            _Escalao = Escalao
            _Horas = Horas
        End Sub
    End Class

End Namespace
