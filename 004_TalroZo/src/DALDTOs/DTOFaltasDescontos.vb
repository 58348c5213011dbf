Namespace DALDTOs
''' <summary>
''' What one kind of absence takes off each service-time count (seniority, progression, competition,
''' retirement), in total and beyond 30 days.
''' </summary>
Public Class DTOFaltaDescontoTempoServ

    ''' <summary>
    ''' The row's own key; FK_Falta holds the key of the absence kind whose deductions the other
    ''' fields carry.
    ''' </summary>
    Public Property PK_FaltaDescontoTempoServico As Integer
    Public Property FK_Falta As Integer
    ''' <summary>
    ''' Each count is a pair of Doubles: the part beyond 30 days, then the total. The constructor
    ''' takes them in the same order, and retirement (Apos_Total) has only a total.
    ''' </summary>
    Public Property Antig_30Mais As Double
    Public Property Antig_Total As Double
    Public Property Prog_30Mais As Double
    Public Property Prog_Total As Double
    Public Property Conc_30Mais As Double
    Public Property Conc_Total As Double
    Public Property Apos_Total As Double

    ''' <summary>
    ''' The nine arguments are positional, and seven of them are Doubles in a row. Passing
    ''' AntigTotal where Antig30Mais belongs still compiles and silently exchanges the two values.
    ''' Every property stays writable after construction.
    ''' </summary>
    Public Sub New(ByVal PKFaltaDescontoTempoServico As Integer, ByVal FKFalta As Integer, ByVal Antig30Mais As Double, ByVal AntigTotal As Double, ByVal Prog30Mais As Double, ByVal ProgTotal As Double, ByVal Conc30Mais As Double, ByVal ConcTotal As Double, ByVal AposTotal As Double)
        Me.PK_FaltaDescontoTempoServico = PKFaltaDescontoTempoServico
        Me.FK_Falta = FKFalta
        Me.Antig_30Mais = Antig30Mais
        Me.Antig_Total = AntigTotal
        Me.Prog_30Mais = Prog30Mais
        Me.Prog_Total = ProgTotal
        Me.Conc_30Mais = Conc30Mais
        Me.Conc_Total = ConcTotal
        Me.Apos_Total = AposTotal
    End Sub

End Class

''' <summary>
''' Which payslip parts one kind of absence reduces, for staff under CGA (RC_) and under Social Security
''' (RSS_), and whether it counts working days.
''' </summary>
Public Class DTOFaltasDescontaVencimento

    Public Property PK_FaltaDescontaVenc As Integer
    Public Property FK_Falta As Integer
    Public Property Letra_Falta As String
    Public Property Descricao_Falta As String
    ''' <summary>
    ''' The RC_ and RSS_ groups mirror each other flag for flag. The one difference is the
    ''' pension-contribution flag, which is RC_CGA in the first group and RSS_SS in the second.
    ''' </summary>
    Public Property RC_SubRefeicao As Boolean
    Public Property RC_Vencimento As Boolean
    Public Property RC_Doenca As Boolean
    Public Property RC_Parentalidade As Boolean
    ''' <summary>
    ''' This is an Integer code rather than a flag. Each regime keeps its own, so the two regimes
    ''' can hold different codes for the same absence kind.
    ''' </summary>
    Public Property RC_ParentalidadeTipoTaxa As Integer
    Public Property RC_Injustificada As Boolean
    Public Property RC_CGA As Boolean
    Public Property RC_ADSE As Boolean
    Public Property RSS_SubRefeicao As Boolean
    Public Property RSS_Vencimento As Boolean
    Public Property RSS_Doenca As Boolean
    Public Property RSS_Parentalidade As Boolean
    Public Property RSS_ParentalidadeTipoTaxa As Integer
    Public Property RSS_Injustificada As Boolean
    Public Property RSS_SS As Boolean
    Public Property RSS_ADSE As Boolean
    ''' <summary>
    ''' The leading underscore keeps this name apart from the constructor parameter FaltaDiasUteis,
    ''' which the constructor assigns to it last.
    ''' </summary>
    Public Property _FaltaDiasUteis As Boolean

    ''' <summary>
    ''' The 21 arguments are positional, and the RC_ and RSS_ halves take the same sequence of
    ''' types. Passing the halves in swapped order therefore compiles and builds a row with the two
    ''' regimes exchanged.
    ''' </summary>
    Public Sub New(ByVal PKFaltaDescontaVenc As Integer, ByVal FKFalta As Integer, ByVal LetraFalta As String, ByVal DescricaoFalta As String, ByVal RCSubRefeicao As Boolean, ByVal RCVencimento As Boolean, ByVal RCDoenca As Boolean, ByVal RCParentalidade As Boolean, ByVal RCParentalidadeTipoTaxa As Integer, ByVal RCInjustificada As Boolean, ByVal RCCGA As Boolean, ByVal RCADSE As Boolean, ByVal RSSSubRefeicao As Boolean, ByVal RSSVencimento As Boolean, ByVal RSSDoenca As Boolean, ByVal RSSParentalidade As Boolean, ByVal RSSParentalidadeTipoTaxa As Integer, ByVal RSSInjustificada As Boolean, ByVal RSSSS As Boolean, ByVal RSSADSE As Boolean, ByVal FaltaDiasUteis As Boolean)
        Me.PK_FaltaDescontaVenc = PKFaltaDescontaVenc
        Me.FK_Falta = FKFalta
        Me.Letra_Falta = LetraFalta
        Me.Descricao_Falta = DescricaoFalta
        Me.RC_SubRefeicao = RCSubRefeicao
        Me.RC_Vencimento = RCVencimento
        Me.RC_Doenca = RCDoenca
        Me.RC_Parentalidade = RCParentalidade
        Me.RC_ParentalidadeTipoTaxa = RCParentalidadeTipoTaxa
        Me.RC_Injustificada = RCInjustificada
        Me.RC_CGA = RCCGA
        Me.RC_ADSE = RCADSE
        Me.RSS_SubRefeicao = RSSSubRefeicao
        Me.RSS_Vencimento = RSSVencimento
        Me.RSS_Doenca = RSSDoenca
        Me.RSS_Parentalidade = RSSParentalidade
        Me.RSS_ParentalidadeTipoTaxa = RSSParentalidadeTipoTaxa
        Me.RSS_Injustificada = RSSInjustificada
        Me.RSS_SS = RSSSS
        Me.RSS_ADSE = RSSADSE
        Me._FaltaDiasUteis = FaltaDiasUteis
    End Sub

End Class

''' <summary>
''' An absence count in days, lesson times, hours and half days.
''' </summary>
Public Class DTOFaltaDiaTempoHorasMeioDia

    ''' <summary>
    ''' All four units are Doubles, so a fractional count such as 1.5 days can be held. Nothing here
    ''' keeps one unit consistent with another.
    ''' </summary>
    Public Property NumeroDias As Double
    Public Property Tempos As Double
    Public Property Horas As Double
    Public Property NumeroMeioDias As Double

    ''' <summary>
    ''' The parameters have the same names as the properties, so each Me. is what sends the value to
    ''' the property. Without it the parameter would be assigned to itself and the property would
    ''' stay 0.
    ''' </summary>
    Public Sub New(ByVal NumeroDias As Double, ByVal Tempos As Double, ByVal Horas As Double, ByVal NumeroMeioDias As Double)
        Me.NumeroDias = NumeroDias
        Me.Tempos = Tempos
        Me.Horas = Horas
        Me.NumeroMeioDias = NumeroMeioDias
    End Sub

End Class

End Namespace
