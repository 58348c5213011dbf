' Holds one set of hourly, total and itemised amounts, keyed by Id and linked by IDVencimento, as
' read-write properties whose setters store exactly what they receive with no checks and no
' derived values.
Namespace DALDTOs
Public Class DTOContratoME

    ''' <summary>
    ''' Id and IDVencimento read 0 until assigned, so 0 is what an unfilled instance reports for
    ''' both keys.
    ''' </summary>
    Private _Id As Int32
    Private _IDVencimento As Int32
    ''' <summary>
    ''' ValorHora and NumeroHoras are kept apart from TotalIliquido, and nothing here multiplies
    ''' them, so a caller who changes either must also set TotalIliquido; for example, setting 10.5
    ''' and 20 does not make TotalIliquido 210, and it keeps its previous value.
    ''' </summary>
    Private _ValorHora As Double
    Private _NumeroHoras As Double
    Private _TotalIliquido As Double
    ''' <summary>
    ''' All amounts are Double, so totals built from them can differ from decimal arithmetic in the
    ''' last digits and should be rounded before they are compared or stored.
    ''' </summary>
    Private _Refeicao As Double
    Private _Natal As Double
    Private _Ferias As Double
    Private _SegurancaSocial As Double
    Private _Cga As Double
    Private _CaixaReligiosa As Double
    Private _Seguro As Double
    ''' <summary>
    ''' A whole-day count, unlike NumeroHoras, which accepts fractions; negative values are not
    ''' rejected.
    ''' </summary>
    Private _DiasSubRefeicao As Int32

    Public Property Id() As Int32
        Get
            Return _Id
        End Get
        Set(ByVal value As Int32)
            _Id = value
        End Set
    End Property

    Public Property IDVencimento() As Int32
        Get
            Return _IDVencimento
        End Get
        Set(ByVal value As Int32)
            _IDVencimento = value
        End Set
    End Property

    Public Property ValorHora() As Double
        Get
            Return _ValorHora
        End Get
        Set(ByVal value As Double)
            _ValorHora = value
        End Set
    End Property

    Public Property NumeroHoras() As Double
        Get
            Return _NumeroHoras
        End Get
        Set(ByVal value As Double)
            _NumeroHoras = value
        End Set
    End Property

    Public Property TotalIliquido() As Double
        Get
            Return _TotalIliquido
        End Get
        Set(ByVal value As Double)
            _TotalIliquido = value
        End Set
    End Property

    Public Property Refeicao() As Double
        Get
            Return _Refeicao
        End Get
        Set(ByVal value As Double)
            _Refeicao = value
        End Set
    End Property

    Public Property Natal() As Double
        Get
            Return _Natal
        End Get
        Set(ByVal value As Double)
            _Natal = value
        End Set
    End Property


    Public Property Ferias() As Double
        Get
            Return _Ferias
        End Get
        Set(ByVal value As Double)
            _Ferias = value
        End Set
    End Property

    Public Property SegurancaSocial() As Double
        Get
            Return _SegurancaSocial
        End Get
        Set(ByVal value As Double)
            _SegurancaSocial = value
        End Set
    End Property

    Public Property Cga() As Double
        Get
            Return _Cga
        End Get
        Set(ByVal value As Double)
            _Cga = value
        End Set
    End Property

    Public Property CaixaReligiosa() As Double
        Get
            Return _CaixaReligiosa
        End Get
        Set(ByVal value As Double)
            _CaixaReligiosa = value
        End Set
    End Property

    Public Property Seguro() As Double
        Get
            Return _Seguro
        End Get
        Set(ByVal value As Double)
            _Seguro = value
        End Set
    End Property

    Public Property DiasSubRefeicao() As Int32
        Get
            Return _DiasSubRefeicao
        End Get
        Set(ByVal value As Int32)
            _DiasSubRefeicao = value
        End Set
    End Property

End Class
End Namespace
