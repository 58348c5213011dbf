' Holds a distance count, a per-unit value and two totals under one id, all supplied together by
' the only constructor and then open to change through the properties.
Namespace DALDTOs
Public Class DTOVencDeslocacoes
    Private __PKVencDeslocacao As Integer
    Private __NumKMS As Double
    Private __ValorKm As Double
    Private __ValorTotal As Double
    Private __ValorTotalR As Double
    Public Property _PKVencDeslocacao As Integer
        Get
            Return __PKVencDeslocacao
        End Get
        Set(value As Integer)
            __PKVencDeslocacao = value
        End Set
    End Property

    Public Property _NumKMS As Double
        Get
            Return __NumKMS
        End Get
        Set(value As Double)
            __NumKMS = value
        End Set
    End Property

    Public Property _ValorKm As Double
        Get
            Return __ValorKm
        End Get
        Set(value As Double)
            __ValorKm = value
        End Set
    End Property

    ''' <summary>
    ''' Not derived from _NumKMS and _ValorKm. With 100 and 0.36 it reads 36 only if the caller
    ''' passed 36, so keeping it equal to the product is the caller's job.
    ''' </summary>
    Public Property _ValorTotal As Double
        Get
            Return __ValorTotal
        End Get
        Set(value As Double)
            __ValorTotal = value
        End Set
    End Property

    ''' <summary>
    ''' Stored separately from _ValorTotal with no link between the two; the constructor sets both
    ''' from its arguments.
    ''' </summary>
    Public Property _ValorTotalR As Double
        Get
            Return __ValorTotalR
        End Get
        Set(value As Double)
            __ValorTotalR = value
        End Set
    End Property

    Public Sub New(PKVencDeslocacao As Integer, NumKMS As Double, ValorKm As Double, ValorTotal As Double, ValorTotalR As Double)
        _PKVencDeslocacao = PKVencDeslocacao
        _NumKMS = NumKMS
        _ValorKm = ValorKm
        _ValorTotal = ValorTotal
        _ValorTotalR = ValorTotalR
    End Sub

End Class
End Namespace
