' Groups the id of the current Trimestre, a list of month numbers, a year and the economic-year id
' of the previous Trimestre into one object, all set by the constructor.
Namespace DALDTOsSASE
Public Class DTOTrimestreActual_Anterior
    Private _idTrimestreActual As Integer
    ''' <summary>
    ''' Holds the caller's list reference rather than a copy, so later changes to that list are seen
    ''' here; the class does not check how many months it holds or their range.
    ''' </summary>
    Private _lMeses As List(Of Integer)
    Private _ano As Integer
    Private _idAnoEconomicoTrimestreAnterior As Integer

    Public Property idTrimestreActual() As Integer
        Get
            Return _idTrimestreActual
        End Get
        Set(ByVal value As Integer)
            _idTrimestreActual = value
        End Set
    End Property

    Public Property lMeses() As List(Of Integer)
        Get
            Return _lMeses
        End Get
        Set(ByVal value As List(Of Integer))
            _lMeses = value
        End Set
    End Property

    Public Property ano() As Integer
        Get
            Return _ano
        End Get
        Set(ByVal value As Integer)
            _ano = value
        End Set
    End Property

    Public Property idAnoEconomicoTrimestreAnterior() As Integer
        Get
            Return _idAnoEconomicoTrimestreAnterior
        End Get
        Set(ByVal value As Integer)
            _idAnoEconomicoTrimestreAnterior = value
        End Set
    End Property

    ''' <summary>
    ''' Arguments map in order to the four fields; three of them are Integers, so a swap among them
    ''' still compiles.
    ''' </summary>
    Public Sub New(ByVal idtrimestreacual As Integer, ByVal lmeses As List(Of Integer), ByVal ano As Integer, ByVal idanoeconomicotrimestreanterior As Integer)
        _idTrimestreActual = idtrimestreacual
        _lMeses = lmeses
        _ano = ano
        _idAnoEconomicoTrimestreAnterior = idanoeconomicotrimestreanterior
    End Sub

End Class
End Namespace
