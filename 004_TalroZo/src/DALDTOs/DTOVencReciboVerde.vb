' Holds hours, an hourly value and four money amounts under one id. All of them are filled by the
' only constructor and can then be changed through the properties. Each amount is stored as given:
' _Total is not computed as _NumeroHoras times _ValorHora, so 10 hours at 15 reads 150 only if 150
' was passed.
Namespace DALDTOs
Public Class DTOVencReciboVerde
    Private __PKVencReciboVerde As Integer
    Private __NumeroHoras As Double
    Private __ValorHora As Double
    Private __Total As Double
    Private __Honorarios As Double
    Private __RetencaoFonte As Double
    Private __IVA As Double

    ''' <summary>
    ''' None of these properties declares an access modifier, so VB makes every one of them Public.
    ''' </summary>
    Property _PKVencReciboVerde As Integer
        Get
            Return __PKVencReciboVerde
        End Get
        Set(value As Integer)
            __PKVencReciboVerde = value
        End Set
    End Property
    Property _NumeroHoras As Double
        Get
            Return __NumeroHoras
        End Get
        Set(value As Double)
            __NumeroHoras = value
        End Set
    End Property
    Property _ValorHora As Double
        Get
            Return __ValorHora
        End Get
        Set(value As Double)
            __ValorHora = value
        End Set
    End Property
    Property _Total As Double
        Get
            Return __Total
        End Get
        Set(value As Double)
            __Total = value
        End Set
    End Property
    Property _Honorarios As Double
        Get
            Return __Honorarios
        End Get
        Set(value As Double)
            __Honorarios = value
        End Set
    End Property
    ''' <summary>
    ''' Stored independently of _Honorarios and _IVA. No sign or range check is made, so positive
    ''' and negative values are kept exactly as passed.
    ''' </summary>
    Property _RetencaoFonte As Double
        Get
            Return __RetencaoFonte
        End Get
        Set(value As Double)
            __RetencaoFonte = value
        End Set
    End Property
    Property _IVA As Double
        Get
            Return __IVA
        End Get
        Set(value As Double)
            __IVA = value
        End Set
    End Property

    ''' <summary>
    ''' Assigns each argument through its setter in parameter order; no parameterless overload
    ''' exists.
    ''' </summary>
    Public Sub New(PKVencReciboVerde As Integer, NumeroHoras As Double, ValorHora As Double, Total As Double, Honorarios As Double, RetencaoFonte As Double, IVA As Double)
        _PKVencReciboVerde = PKVencReciboVerde
        _NumeroHoras = NumeroHoras
        _ValorHora = ValorHora
        _Total = Total
        _Honorarios = Honorarios
        _RetencaoFonte = RetencaoFonte
        _IVA = IVA
    End Sub
End Class
End Namespace
