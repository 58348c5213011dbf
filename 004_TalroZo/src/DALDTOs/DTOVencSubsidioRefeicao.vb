' Holds one meal-allowance breakdown tied to a pay record through FK_Vencimento. It keeps working
' days and their value, absences and their value, a net value, R days and totals for the current
' and earlier years, an update block, the absence list, a daily multi-currency value and an
' integer list for NA. Every figure is stored as passed; none is derived from another, so a change
' to one does not update the rest.
Namespace DALDTOs
Public Class DTOVencSubsidioRefeicao
    Private _PK_VencimentoSubRefeicao As Integer
    Public Property PK_VencimentoSubRefeicao() As Integer
        Get
            Return _PK_VencimentoSubRefeicao
        End Get
        Set(ByVal value As Integer)
            _PK_VencimentoSubRefeicao = value
        End Set
    End Property

    Private _FK_Vencimento As Integer
    Public Property FK_Vencimento() As Integer
        Get
            Return _FK_Vencimento
        End Get
        Set(ByVal value As Integer)
            _FK_Vencimento = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing here multiplies Dias_Uteis by a daily rate; ValorTotal_Dias is whatever the caller
    ''' supplied.
    ''' </summary>
    Private _Dias_Uteis As Integer
    Public Property Dias_Uteis() As Integer
        Get
            Return _Dias_Uteis
        End Get
        Set(ByVal value As Integer)
            _Dias_Uteis = value
        End Set
    End Property

    Private _ValorTotal_Dias As Double
    Public Property ValorTotal_Dias() As Double
        Get
            Return _ValorTotal_Dias
        End Get
        Set(ByVal value As Double)
            _ValorTotal_Dias = value
        End Set
    End Property

    Private _Dias_Faltas As Integer
    Public Property Dias_Faltas() As Integer
        Get
            Return _Dias_Faltas
        End Get
        Set(ByVal value As Integer)
            _Dias_Faltas = value
        End Set
    End Property

    Private _ValorTotal_Faltas As Double
    Public Property ValorTotal_Faltas() As Double
        Get
            Return _ValorTotal_Faltas
        End Get
        Set(ByVal value As Double)
            _ValorTotal_Faltas = value
        End Set
    End Property

    ''' <summary>
    ''' ValorDias_MenosFaltas is stored, not derived. With ValorTotal_Dias 100.0 and
    ''' ValorTotal_Faltas 10.0, it keeps any value passed instead of becoming 90.0.
    ''' </summary>
    Private _ValorDias_MenosFaltas As Double
    Public Property ValorDias_MenosFaltas() As Double
        Get
            Return _ValorDias_MenosFaltas
        End Get
        Set(ByVal value As Double)
            _ValorDias_MenosFaltas = value
        End Set
    End Property

    ''' <summary>
    ''' The R figures are split by year: DiasR_CorrenteAno and TotalR_CorrenteAno here,
    ''' DiasR_AnosAnteriores and ValorR_AnosAnteriores further down, each pair set independently.
    ''' </summary>
    Private _DiasR_CorrenteAno As Integer
    Public Property DiasR_CorrenteAno() As Integer
        Get
            Return _DiasR_CorrenteAno
        End Get
        Set(ByVal value As Integer)
            _DiasR_CorrenteAno = value
        End Set
    End Property

    Private _TotalR_CorrenteAno As Double
    Public Property TotalR_CorrenteAno() As Double
        Get
            Return _TotalR_CorrenteAno
        End Get
        Set(ByVal value As Double)
            _TotalR_CorrenteAno = value
        End Set
    End Property

    Private _Actualizacao_ValorActual As Double
    Public Property Actualizacao_ValorActual() As Double
        Get
            Return _Actualizacao_ValorActual
        End Get
        Set(ByVal value As Double)
            _Actualizacao_ValorActual = value
        End Set
    End Property

    Private _Actualizacao_ValorAnterior As Double
    Public Property Actualizacao_ValorAnterior() As Double
        Get
            Return _Actualizacao_ValorAnterior
        End Get
        Set(ByVal value As Double)
            _Actualizacao_ValorAnterior = value
        End Set
    End Property

    ''' <summary>
    ''' Actualizacao_Diferenca is not computed from ValorActual minus ValorAnterior, and
    ''' Actualizacao_Total is not computed from Diferenca and Dias. Given 5.0 and 4.5, any Diferenca
    ''' passed is kept.
    ''' </summary>
    Private _Actualizacao_Diferenca As Double
    Public Property Actualizacao_Diferenca() As Double
        Get
            Return _Actualizacao_Diferenca
        End Get
        Set(ByVal value As Double)
            _Actualizacao_Diferenca = value
        End Set
    End Property

    Private _Actualizacao_Dias As Integer
    Public Property Actualizacao_Dias() As Integer
        Get
            Return _Actualizacao_Dias
        End Get
        Set(ByVal value As Integer)
            _Actualizacao_Dias = value
        End Set
    End Property

    Private _Actualizacao_Total As Double
    Public Property Actualizacao_Total() As Double
        Get
            Return _Actualizacao_Total
        End Get
        Set(ByVal value As Double)
            _Actualizacao_Total = value
        End Set
    End Property

    Private _DiasR_AnosAnteriores As Integer
    Public Property DiasR_AnosAnteriores() As Integer
        Get
            Return _DiasR_AnosAnteriores
        End Get
        Set(ByVal value As Integer)
            _DiasR_AnosAnteriores = value
        End Set
    End Property

    Private _ValorR_AnosAnteriores As Double
    Public Property ValorR_AnosAnteriores() As Double
        Get
            Return _ValorR_AnosAnteriores
        End Get
        Set(ByVal value As Double)
            _ValorR_AnosAnteriores = value
        End Set
    End Property

    ''' <summary>
    ''' The list is stored and returned by reference, not copied, and Nothing is accepted. Adding to
    ''' or removing from it anywhere changes what this object reports.
    ''' </summary>
    Private _Lista_Faltas As List(Of DTOVencimentoFaltasDescontar)
    Public Property Lista_Faltas() As List(Of DTOVencimentoFaltasDescontar)
        Get
            Return _Lista_Faltas
        End Get
        Set(ByVal value As List(Of DTOVencimentoFaltasDescontar))
            _Lista_Faltas = value
        End Set
    End Property

    ''' <summary>
    ''' Despite the leading underscore, this and _ListaFaltasPara_NA are public auto-implemented
    ''' properties, not fields, so they are part of the object's public surface.
    ''' </summary>
    Public Property _ValorDiarioMultiMoeda As Double

    ''' <summary>
    ''' This integer list is also held by reference, exactly as passed.
    ''' </summary>
    Public Property _ListaFaltasPara_NA As List(Of Integer)

    ''' <summary>
    ''' The constructor takes nineteen positional arguments with long runs of Double. Misplacing two
    ''' neighbouring amounts compiles silently, so named arguments are the surest way to call it.
    ''' </summary>
    Public Sub New(ByVal PKVencimentoSubRefeicao As Integer, ByVal FKVencimento As Integer, ByVal DiasUteis As Integer, ByVal ValorTotalDias As Double, ByVal DiasFaltas As Integer, ByVal ValorTotalFaltas As Double, ByVal ValorDiasMenosFaltas As Double,
                   ByVal DiasRCorrenteAno As Integer, ByVal TotalRCorrenteAno As Double, ByVal ActualizacaoValorActual As Double, ByVal ActualizacaoValorAnterior As Double, ByVal ActualizacaoDiferenca As Double, ByVal ActualizacaoDias As Integer,
                   ByVal ActualizacaoTotal As Double, ByVal DiasRAnosAnteriores As Integer, ByVal ValorRAnosAnteriores As Double, ByVal ListaFaltas As List(Of DTOVencimentoFaltasDescontar), ByVal ValorDiarioMultiMoeda As Double, ByVal ListaFaltasPara_NA As List(Of Integer))

        _PK_VencimentoSubRefeicao = PKVencimentoSubRefeicao
        _FK_Vencimento = FKVencimento
        _Dias_Uteis = DiasUteis
        _ValorTotal_Dias = ValorTotalDias
        _Dias_Faltas = DiasFaltas
        _ValorTotal_Faltas = ValorTotalFaltas
        _ValorDias_MenosFaltas = ValorDiasMenosFaltas
        _DiasR_CorrenteAno = DiasRCorrenteAno
        _TotalR_CorrenteAno = TotalRCorrenteAno
        _Actualizacao_ValorActual = ActualizacaoValorActual
        _Actualizacao_ValorAnterior = ActualizacaoValorAnterior
        _Actualizacao_Diferenca = ActualizacaoDiferenca
        _Actualizacao_Dias = ActualizacaoDias
        _Actualizacao_Total = ActualizacaoTotal
        _DiasR_AnosAnteriores = DiasRAnosAnteriores
        _ValorR_AnosAnteriores = ValorRAnosAnteriores
        _Lista_Faltas = ListaFaltas
        ' These two lines go through the auto-property setters, while the earlier lines write
        ' backing fields directly.
        Me._ValorDiarioMultiMoeda = ValorDiarioMultiMoeda
        Me._ListaFaltasPara_NA = ListaFaltasPara_NA

    End Sub
End Class
End Namespace
