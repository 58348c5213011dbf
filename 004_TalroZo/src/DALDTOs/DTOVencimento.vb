' Plain data records for salary processing: a salary record for one person and contract with its
' totals, tax and financing fields, plus child records tied to it through FK_Vencimento
' (social-security deduction lines, absences to discount, a parenthood subsidy summary,
' cleaning-staff hours) and a before/after audit entry. Each class is filled through a single
' constructor that sets every property, and after that the properties stay publicly writable. The
' only logic is the month-name property on the absence record, which parses that record's own date
' text. All other dates, apart from the log timestamp, are kept as strings, so any parsing is up
' to the consumer.
Imports System.Data.SqlClient
Imports System.Data.OleDb

Namespace DALDTOs

    ''' <summary>
    ''' One social-security deduction line for the salary record whose key is in FK_Vencimento. The
    ''' constructor takes all thirteen values by position, so callers must keep their argument order
    ''' in step with the parameter list.
    ''' </summary>
    Public Class DTOVencimentoDescontoSS
        Public Property PK_VencimentoDescontoSS As Integer
        Public Property FK_Vencimento As Integer
        ''' <summary>
        ''' The reference period is stored as free text, and nothing here checks its format.
        ''' </summary>
        Public Property AnoMes_Referencia As String
        Public Property Numero_SS As String
        Public Property Nome_Pessoa As String
        Public Property Data_Nascimento As String
        Public Property Numero_Dias As Double
        ''' <summary>
        ''' The sign for the day count is a separate text field next to the numeric Numero_Dias, and
        ''' nothing in this class combines the two.
        ''' </summary>
        Public Property Sinal_Dias As String
        Public Property Tipo_Remuneracao As String
        Public Property Valor_Abono As Double
        ''' <summary>
        ''' The sign for the allowance amount uses the same separate-text pattern as Sinal_Dias.
        ''' </summary>
        Public Property Sinal_Remuneracao As String
        Public Property Taxa_Aplicada As Double
        Public Property Valor_Desconto As Double

        'Construtor
        Public Sub New(ByVal PKVencimentoDescontoSS As Integer, ByVal FKVencimento As Integer, ByVal AnoMesReferencia As String, _
                       ByVal NumeroSS As String, ByVal NomePessoa As String, ByVal DataNascimento As String, ByVal NumeroDias As Double, _
                       ByVal SinalDias As String, ByVal TipoRemuneracao As String, ByVal ValorAbono As Double, ByVal SinalRemuneracao As String, _
                       ByVal TaxaAplicada As Double, ByVal ValorDesconto As Double)
            ' VB backs each auto-implemented property Foo with a hidden field _Foo, so these lines
            ' write the backing fields directly. Renaming a property without renaming its
            ' assignment here stops the build.
            _PK_VencimentoDescontoSS = PKVencimentoDescontoSS
            _FK_Vencimento = FKVencimento
            _AnoMes_Referencia = AnoMesReferencia
            _Numero_SS = NumeroSS
            _Nome_Pessoa = NomePessoa
            _Data_Nascimento = DataNascimento
            _Numero_Dias = NumeroDias
            _Sinal_Dias = SinalDias
            _Tipo_Remuneracao = TipoRemuneracao
            _Valor_Abono = ValorAbono
            _Sinal_Remuneracao = SinalRemuneracao
            _Taxa_Aplicada = TaxaAplicada
            _Valor_Desconto = ValorDesconto
        End Sub
    End Class

    ''' <summary>
    ''' An absence that may be discounted from the salary record in FK_Vencimento. The last four
    ''' constructor parameters are optional, so a six-argument call gives Descontar_Falta False,
    ''' Tipo_Percentagem 0, PassouTempos_ADias False and FaltasGreve_TempoNaoLetivo 0.
    ''' </summary>
    Public Class DTOVencimentoFaltasDescontar
        Public Property PK_VencimentoFaltaDescontar As Integer
        Public Property FK_Vencimento As Integer
        Public Property FK_FaltaFuncionario As Integer
        ''' <summary>
        ''' The absence date is kept as text. Only Nome_Mes_Falta reads it, and that property
        ''' expects exactly the dd/MM/yyyy layout.
        ''' </summary>
        Public Property Data_Falta As String
        Public Property Nome_Falta As String
        Public Property Numero_Tempos As Double
        Public Property Descontar_Falta As Boolean
        Public Property Tipo_Percentagem As Integer
        Public Property PassouTempos_ADias As Boolean
        Public Property FaltasGreve_TempoNaoLetivo As Integer

        'Construtor
        Public Sub New(ByVal PKVencimentoFaltaDescontar As Integer, _
                       ByVal FKVencimento As Integer, _
                       ByVal FKFaltaFuncionario As Integer, _
                       ByVal DataFalta As String, _
                       ByVal NomeFalta As String, _
                       ByVal NumeroTempos As Double, _
                       Optional ByVal DescontarFalta As Boolean = False, _
                       Optional ByVal TipoPercentagem As Integer = 0, _
                       Optional ByVal PassouTemposADias As Boolean = False, _
                       Optional ByVal FaltasGreveTempoNaoLetivo As Integer = 0)
            _PK_VencimentoFaltaDescontar = PKVencimentoFaltaDescontar
            _FK_Vencimento = FKVencimento
            _FK_FaltaFuncionario = FKFaltaFuncionario
            _Data_Falta = DataFalta
            _Nome_Falta = NomeFalta
            _Numero_Tempos = NumeroTempos
            _Descontar_Falta = DescontarFalta
            _Tipo_Percentagem = TipoPercentagem
            _PassouTempos_ADias = PassouTemposADias
            _FaltasGreve_TempoNaoLetivo = FaltasGreveTempoNaoLetivo
        End Sub

        ''' <summary>The name of the month of the absence ("Março"); "" when Data_Falta is no dd/MM/yyyy date.</summary>
        Public ReadOnly Property Nome_Mes_Falta As String
            Get
                Dim D As Date
                ' The exact format with invariant culture and no styles needs a two-digit day and
                ' month, slash separators and a four-digit year, with no time part and no
                ' surrounding spaces. A one-digit day, dash separators or a Nothing string all
                ' fail, and the property returns "" instead of throwing. Because the culture is
                ' invariant, the result does not depend on the thread culture.
                If Not Date.TryParseExact(_Data_Falta, "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, D) Then Return ""
                ' After a successful parse, D.Month always lies between 1 and 12, so the helper
                ' only ever gets a valid month number.
                Return GLOBAL_.UtilService.DaNomeMes(D.Month)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' An audit entry for one change to a salary record. It pairs the previous (_Anterior) and new
    ''' (_Actual) values of base salary, allowances, deductions, amount to receive and notes, and
    ''' records which user made the change and from which IP address. Unlike the other records,
    ''' Data_Log is a real Date.
    ''' </summary>
    Public Class DTOVencimentoLog
        Public Property PK_VencimentoLog As Integer
        Public Property Tipo_Log As String
        Public Property Data_Log As Date

        'Guardar os valores de valores iniciais
        Public Property Venc_BaseAnterior As Double
        Public Property Abonos_Anterior As Double
        Public Property Descontos_Anterior As Double
        Public Property Receber_Anterior As Double
        Public Property Observacoes_Anterior As String

        'Guardar os valores finais
        Public Property Venc_BaseActual As Double
        Public Property Abonos_Actual As Double
        Public Property Descontos_Actual As Double
        Public Property Receber_Actual As Double
        Public Property Observacoes_Actual As String

        Public Property Endereco_IP As String
        Public Property FK_Utilizador As Integer
        Public Property Nome_Utilizador As String
        ''' <summary>
        ''' The property name itself starts with an underscore, so its hidden backing field is
        ''' __GravouSemRecalcDescontos. The assignment in the constructor therefore goes through the
        ''' property setter, not a field.
        ''' </summary>
        Public Property _GravouSemRecalcDescontos As Boolean


        'Construtor
        Public Sub New(ByVal PKVencimentoLog As Integer, ByVal TipoLog As String, _
                   ByVal DataLog As Date, ByVal VencBaseAnterior As Double, ByVal AbonosAnterior As Double, ByVal DescontosAnterior As Double, _
                   ByVal ReceberAnterior As Double, ByVal ObservacoesAnterior As String, ByVal VencBaseActual As Double, _
                   ByVal AbonosActual As Double, ByVal DescontosActual As Double, ByVal ReceberActual As Double, _
                   ByVal ObservacoesActual As String, ByVal EnderecoIP As String, ByVal FKUtilizador As Integer, ByVal NomeUtilizador As String, ByVal GravouSemRecalcDescontos As Boolean)
            _PK_VencimentoLog = PKVencimentoLog
            _Tipo_Log = TipoLog
            _Data_Log = DataLog
            _Venc_BaseAnterior = VencBaseAnterior
            _Abonos_Anterior = AbonosAnterior
            _Descontos_Anterior = DescontosAnterior
            _Receber_Anterior = ReceberAnterior
            _Observacoes_Anterior = ObservacoesAnterior
            _Venc_BaseActual = VencBaseActual
            _Abonos_Actual = AbonosActual
            _Descontos_Actual = DescontosActual
            _Receber_Actual = ReceberActual
            _Observacoes_Actual = ObservacoesActual
            _Endereco_IP = EnderecoIP
            _FK_Utilizador = FKUtilizador
            _Nome_Utilizador = NomeUtilizador
            _GravouSemRecalcDescontos = GravouSemRecalcDescontos
        End Sub
    End Class

    ''' <summary>
    ''' The salary record for one person and contract: hours, base salary, totals, IRS rates,
    ''' employer contribution rates, funding source and fiscal situation. Two properties use
    ''' explicit private fields and the rest are auto-implemented.
    ''' </summary>
    Public Class DTOVencimentosDadosFunc
        ''' <summary>
        ''' These explicit fields back Actividade_Vencimentos and Vencimentos_Base. The property
        ''' names are plural and the fields singular, so the constructor fills them by field name.
        ''' </summary>
        Private _Actividade_Vencimento As Integer
        Private _Vencimento_Base As Double

        ''' <summary>
        ''' These public property names begin with an underscore, so callers must write the
        ''' underscore too. Their hidden backing fields carry a double underscore, which means the
        ''' constructor assignments to these names run through the setters.
        ''' </summary>
        Public Property _SitFiscalEstadocivil As String
        Public Property _SitFiscalTitulares As Integer
        Public Property _SitFiscalDependentes As Integer
        Public Property _NovoPostoTrabalho As Boolean
        Public Property _TipoReducaoTaxaIRS As String
        Public Property _TipoReducaoTaxaIRSValor As Double
        Public Property _CategoriaProfissional As String
        Public Property _GravouSemRecalDescontos As Boolean
        Public Property _TipoProcessamentoAngola As String
        Public Property _VencBasePT As Double = 0 'Angola - Subsidio e Benefícios Sociais - Montante ilíquido - para que nos descontos o IACF não faça com que o valor final seja liquido

        Public Property PK_Vencimento As Integer
        Public Property Nome_Pessoal As String
        Public Property FK_Vinculo As Integer
        Public Property Nome_Vinculo As String
        Public Property Indice_Vencimento As Integer

        Public Property Actividade_Vencimentos As Integer
            Get
                Return _Actividade_Vencimento
            End Get
            Set(ByVal value As Integer)
                _Actividade_Vencimento = value
            End Set
        End Property

        ''' <summary>
        ''' The weekly hours are stored separately from the full-time reference hours, and no ratio
        ''' between them is computed here.
        ''' </summary>
        Public Property Horario_Semanal As Double
        Public Property Horario_Completo As Double
        ''' <summary>
        ''' The three hour fields keyed by FF111, FF123 and FF242 are stored independently. Nothing
        ''' checks that they add up to Horario_Semanal.
        ''' </summary>
        Public Property Horario_FF111 As Double
        Public Property Horario_FF123 As Double
        Public Property Horario_FF242 As Double

        Public Property Vencimentos_Base As Double
            Get
                Return _Vencimento_Base
            End Get
            Set(ByVal value As Double)
                _Vencimento_Base = value
            End Set
        End Property

        ''' <summary>
        ''' The hour-based salary is kept apart from Vencimentos_Base, and neither value is derived
        ''' from the other here.
        ''' </summary>
        Public Property Vencimento_Horario As Double
        Public Property Total_Abonos As Double
        Public Property Total_Descontos As Double
        ''' <summary>
        ''' Total_Receber is stored as passed, not computed from Total_Abonos minus Total_Descontos.
        ''' Whoever changes one total must keep the others consistent.
        ''' </summary>
        Public Property Total_Receber As Double
        Public Property Observacoes_Vencimento As String
        Public Property Tipo_Processamento As String
        ''' <summary>
        ''' The processing and change dates are strings, so ordering or comparing them needs parsing
        ''' by the consumer.
        ''' </summary>
        Public Property Data_Processado As String
        Public Property Data_Alteracao As String
        Public Property Numero_Alteracao As String
        ''' <summary>
        ''' The allowances and IRS rate used for retroactive amounts are kept separate from
        ''' TaxaIRS_Vencimento, the rate for the regular salary.
        ''' </summary>
        Public Property Abonos_ParaRetroactivos As Double
        Public Property TaxaIRS_Retroactivos As Double
        Public Property TaxaIRS_Vencimento As Double
        Public Property Fonte_Financiamento As Integer
        Public Property Taxa_ReducaoSalarial As Double
        Public Property TaxaEntidade_SS As Double
        Public Property TaxaEntidade_CGA As Double

        'Construtor
        Public Sub New(ByVal PKVencimento As Integer, ByVal NomePessoal As String, _
                       ByVal FKVinculo As Integer, ByVal NomeVinculo As String, _
                       ByVal IndiceVencimento As Integer, ByVal ActividadeVencimento As Integer, _
                       ByVal HorarioSemanal As Double, ByVal HorarioCompleto As Double, _
                       ByVal VencimentoBase As Double, ByVal VencimentoHorario As Double, _
                       ByVal HorarioFF111 As Double, ByVal HorarioFF123 As Double, ByVal HorarioFF242 As Double, _
                       ByVal TotalAbonos As Double, ByVal TotalDescontos As Double, _
                       ByVal TotalReceber As Double, ByVal ObservacoesVencimento As String, _
                       ByVal TipoProcessamento As String, ByVal DataProcessado As String, ByVal DataAlteracao As String, _
                       ByVal NumeroAlteracao As String, ByVal AbonosParaRetroactivos As Double, ByVal TaxaIRSRetroactivos As Double, _
                       ByVal TaxaIRSVencimento As Double, ByVal FonteFinanciamento As Integer, _
                       ByVal TaxaReducaoSalarial As Double, ByVal TaxaEntidadeSS As Double, _
                       ByVal TaxaEntidadeCGA As Double, ByVal SitFiscalEstadocivil As String, _
                       ByVal SitFiscalTitulares As Integer, ByVal SitFiscalDependentes As Integer, ByVal NovoPostoTrabalho As Boolean, _
                       ByVal TipoReducaoTaxaIRS As String, ByVal TipoReducaoTaxaIRSValor As Double, _
                       ByVal CategoriaProfissional As String, ByVal GravouSemRecalDescontos As Boolean, ByVal TipoProcessamentoAngola As String, ByVal VencBasePT As Double)
            ' The constructor takes thirty-eight positional parameters, many of them adjacent
            ' Doubles, so swapping two arguments still compiles. The parameter order also differs
            ' from the declaration order: VencimentoBase and VencimentoHorario come before the
            ' three FF hour values.
            _PK_Vencimento = PKVencimento
            _Nome_Pessoal = NomePessoal
            _FK_Vinculo = FKVinculo
            _Nome_Vinculo = NomeVinculo
            _Indice_Vencimento = IndiceVencimento
            ' This writes the private field directly, bypassing the Actividade_Vencimentos
            ' property, which has the same effect because the setter only stores the value.
            _Actividade_Vencimento = ActividadeVencimento
            _Horario_Semanal = HorarioSemanal
            _Horario_Completo = HorarioCompleto
            _Vencimento_Base = VencimentoBase
            _Vencimento_Horario = VencimentoHorario
            _Horario_FF111 = HorarioFF111
            _Horario_FF123 = HorarioFF123
            _Horario_FF242 = HorarioFF242
            _Total_Abonos = TotalAbonos
            _Total_Descontos = TotalDescontos
            _Total_Receber = TotalReceber
            _Observacoes_Vencimento = ObservacoesVencimento
            _Tipo_Processamento = TipoProcessamento
            _Data_Processado = DataProcessado
            _Data_Alteracao = DataAlteracao
            _Numero_Alteracao = NumeroAlteracao
            _Abonos_ParaRetroactivos = AbonosParaRetroactivos
            _TaxaIRS_Retroactivos = TaxaIRSRetroactivos
            _TaxaIRS_Vencimento = TaxaIRSVencimento
            _Fonte_Financiamento = FonteFinanciamento
            _Taxa_ReducaoSalarial = TaxaReducaoSalarial
            _TaxaEntidade_SS = TaxaEntidadeSS
            _TaxaEntidade_CGA = TaxaEntidadeCGA
            _SitFiscalEstadocivil = SitFiscalEstadocivil
            _SitFiscalTitulares = SitFiscalTitulares
            _SitFiscalDependentes = SitFiscalDependentes
            _NovoPostoTrabalho = NovoPostoTrabalho
            _TipoReducaoTaxaIRS = TipoReducaoTaxaIRS
            _TipoReducaoTaxaIRSValor = TipoReducaoTaxaIRSValor
            _CategoriaProfissional = CategoriaProfissional
            _GravouSemRecalDescontos = GravouSemRecalDescontos
            _TipoProcessamentoAngola = TipoProcessamentoAngola
            _VencBasePT = VencBasePT
        End Sub

    End Class

    ''' <summary>
    ''' The parenthood subsidy summary for one salary record, with per-month and per-day breakdowns
    ''' and the absences that feed it.
    ''' </summary>
    Public Class DTOVencParentalidade
        Public Property PK_VencimentoParentalidade As Integer
        Public Property FK_Vencimento As Integer
        Public Property Mes_Inicio As Integer
        Public Property ValorTotal_Meses As Double
        Public Property Valor_Subsidio As Double
        Public Property Total_Dias As Integer
        Public Property Total_ValorIliquido As Double
        ''' <summary>
        ''' The retroactive amount is split between the current year and earlier years.
        ''' DTOVencPessoalLimpeza uses the same split.
        ''' </summary>
        Public Property Retroactivo_Ano As Double
        Public Property Retroactivo_AnosAnteriores As Double

        Public Property Parentalidade_Meses As List(Of DTOParentalidadeMeses)
        Public Property Parentalidade_Dias As List(Of DTOParentalidadeDias)
        Public Property Lista_Faltas As List(Of DTOVencimentoFaltasDescontar)


        'Construtor
        Public Sub New(ByVal PKVencimentoParentalidade As Integer, _
                       ByVal FKVencimento As Integer, _
                       ByVal MesInicio As Integer, _
                       ByVal ValorTotalMeses As Double, _
                       ByVal ValorSubsidio As Double, _
                       ByVal TotalDias As Integer, _
                       ByVal TotalValorIliquido As Double, _
                       ByVal RetroactivoAno As Double, _
                       ByVal RetroactivoAnosAnteriores As Double, _
                       ByVal ParentalidadeMeses As List(Of DTOParentalidadeMeses), _
                       ByVal ParentalidadeDias As List(Of DTOParentalidadeDias), _
                       ByVal ListaFaltas As List(Of DTOVencimentoFaltasDescontar))
            _PK_VencimentoParentalidade = PKVencimentoParentalidade
            _FK_Vencimento = FKVencimento
            _Mes_Inicio = MesInicio
            _ValorTotal_Meses = ValorTotalMeses
            _Valor_Subsidio = ValorSubsidio
            _Total_Dias = TotalDias
            _Total_ValorIliquido = TotalValorIliquido
            _Retroactivo_Ano = RetroactivoAno
            _Retroactivo_AnosAnteriores = RetroactivoAnosAnteriores
            ' List(Of T) is a reference type, so these assignments keep the caller's own list
            ' instances. Later changes the caller makes to those lists show through here, and a
            ' Nothing argument leaves the property Nothing.
            _Parentalidade_Meses = ParentalidadeMeses
            _Parentalidade_Dias = ParentalidadeDias
            _Lista_Faltas = ListaFaltas
        End Sub
    End Class

    ''' <summary>
    ''' Hours worked by cleaning staff for one salary record. Valor_Total is stored as passed, not
    ''' computed: 10 hours at 5.0 per hour shows 50 only if the caller passes 50.
    ''' </summary>
    Public Class DTOVencPessoalLimpeza
        Public Property PK_VencPessoalLimpeza As Integer
        Public Property FK_Vencimento As Integer
        Public Property Numero_Horas As Double
        Public Property Valor_Hora As Double
        Public Property Valor_Total As Double
        Public Property Retroactivo_Ano As Double
        Public Property Retroactivo_AnosAnteriores As Double

        'Construtor
        Public Sub New(ByVal PKVencPessoalLimpeza As Integer, ByVal FKVencimento As Integer, ByVal NumeroHoras As Double, ByVal ValorHora As Double, ByVal ValorTotal As Double, ByVal RetroactivoAno As Double, ByVal RetroactivoAnosAnteriores As Double)
            _PK_VencPessoalLimpeza = PKVencPessoalLimpeza
            _FK_Vencimento = FKVencimento
            _Numero_Horas = NumeroHoras
            _Valor_Hora = ValorHora
            _Valor_Total = ValorTotal
            _Retroactivo_Ano = RetroactivoAno
            _Retroactivo_AnosAnteriores = RetroactivoAnosAnteriores
        End Sub
    End Class

End Namespace
