' Holds night-work pay figures for one pay record linked through FK_Vencimento: hours, a
' full-schedule figure, a total and two retroactive amounts. Each value is stored as given, with
' no calculation or range check.
Namespace DALDTOs
Public Class DTOVencTrabalhoNocturno
    Private _PK_VencTrabalhoNocturno As Integer
    Public Property PK_VencTrabalhoNocturno() As Integer
        Get
            Return _PK_VencTrabalhoNocturno
        End Get
        Set(ByVal value As Integer)
            _PK_VencTrabalhoNocturno = value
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
    ''' Numero_Horas is Double, so fractional hours such as 7.5 are kept; negative values are not
    ''' rejected.
    ''' </summary>
    Private _Numero_Horas As Double
    Public Property Numero_Horas() As Double
        Get
            Return _Numero_Horas
        End Get
        Set(ByVal value As Double)
            _Numero_Horas = value
        End Set
    End Property

    Private _Horario_Completo As Double
    Public Property Horario_Completo() As Double
        Get
            Return _Horario_Completo
        End Get
        Set(ByVal value As Double)
            _Horario_Completo = value
        End Set
    End Property

    ''' <summary>
    ''' ValorTotal_Horario is not derived here from Numero_Horas or Horario_Completo; it holds
    ''' whatever the caller passed.
    ''' </summary>
    Private _ValorTotal_Horario As Double
    Public Property ValorTotal_Horario() As Double
        Get
            Return _ValorTotal_Horario
        End Get
        Set(ByVal value As Double)
            _ValorTotal_Horario = value
        End Set
    End Property


    ''' <summary>
    ''' Valor_Retroactivo and Valor_RetroactivoR are separate amounts, and neither is added to
    ''' ValorTotal_Horario here.
    ''' </summary>
    Private _Valor_Retroactivo As Double
    Public Property Valor_Retroactivo() As Double
        Get
            Return _Valor_Retroactivo
        End Get
        Set(ByVal value As Double)
            _Valor_Retroactivo = value
        End Set
    End Property

    Private _Valor_RetroactivoR As Double
    Public Property Valor_RetroactivoR() As Double
        Get
            Return _Valor_RetroactivoR
        End Get
        Set(ByVal value As Double)
            _Valor_RetroactivoR = value
        End Set
    End Property

    ''' <summary>
    ''' Parameter order matches property order. After the two Integer keys come five Double
    ''' arguments, so swapping two of them compiles without warning.
    ''' </summary>
    Public Sub New(ByVal PKVencTrabalhoNocturno As Integer, ByVal FKVencimento As Integer, ByVal NumeroHoras As Double, ByVal HorarioCompleto As Double, ByVal ValorTotalHorario As Double,
                   ByVal ValorRetroactivo As Double, ByVal ValorRetroactivoR As Double)

        _PK_VencTrabalhoNocturno = PKVencTrabalhoNocturno
        _FK_Vencimento = FKVencimento
        _Numero_Horas = NumeroHoras
        _Horario_Completo = HorarioCompleto
        _ValorTotal_Horario = ValorTotalHorario
        _Valor_Retroactivo = ValorRetroactivo
        _Valor_RetroactivoR = ValorRetroactivoR
    End Sub
End Class
End Namespace
