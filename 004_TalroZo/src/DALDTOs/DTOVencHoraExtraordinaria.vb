' Holds one overtime pay line for a vencimento, split into a current set and a retroactive set (R
' suffix). Each set has tiers 1 and 2 for D and N, each with a coefficient, hours and value, plus
' separate L hours and values that reuse the same tier coefficients. CalcularValorFinal overwrites
' the value fields from two hourly rates via CalculaValor, then sums the chosen set with
' CalculaTotalAbonos or CalculaTotalAbonosAA. Totals read before that call reflect whatever values
' the constructor received. TemValores looks at hours only, so callers can skip lines with nothing
' to price.
Namespace DALDTOs
Public Class DTOVencHoraExtraordinaria

#Region "Propriedades"

    ''' <summary>
    ''' The L hours and values are priced with ValorHoraLet but take the coefficient of the matching
    ''' tier, e.g. _Horas1DL uses Coef1_D and _Horas2NLR uses Coef2_NR.
    ''' </summary>
    Public Property _Horas1DL As Double
    Public Property _Valor1DL As Double
    Public Property _Horas2DL As Double
    Public Property _Valor2DL As Double
    Public Property _Horas1NL As Double
    Public Property _Valor1NL As Double
    Public Property _Horas2NL As Double
    Public Property _Valor2NL As Double
    Public Property _Horas1DLR As Double
    Public Property _Valor1DLR As Double
    Public Property _Horas2DLR As Double
    Public Property _Valor2DLR As Double
    Public Property _Horas1NLR As Double
    Public Property _Valor1NLR As Double
    Public Property _Horas2NLR As Double
    Public Property _Valor2NLR As Double


    ''' <summary>
    ''' Starts as an empty list and the constructor never assigns it, so it is not Nothing after
    ''' construction unless a caller sets it.
    ''' </summary>
    Public Property _LRetroativosMensais As New List(Of DTOHExtraRetroativoMes)

    Public Property PK_VencHoraExtraordinaria As Integer
    Public Property FK_Vencimento As Integer
    ''' <summary>
    ''' CalcularValorFinal never recomputes Valor_Fixo or Valor_FixoR; they enter the totals exactly
    ''' as loaded.
    ''' </summary>
    Public Property Valor_Fixo As Double
    Public Property Coef1_D As Double
    Public Property Hora1_D As Double
    Public Property Valor1_D As Double
    Public Property Coef2_D As Double
    Public Property Hora2_D As Double
    Public Property Valor2_D As Double
    Public Property Coef1_N As Double
    Public Property Hora1_N As Double
    Public Property Valor1_N As Double
    Public Property Coef2_N As Double
    Public Property Hora2_N As Double
    Public Property Valor2_N As Double

    'Retroativa
    Public Property Valor_FixoR As Double
    Public Property Coef1_DR As Double
    Public Property Hora1_DR As Double
    Public Property Valor1_DR As Double
    Public Property Coef2_DR As Double
    Public Property Hora2_DR As Double
    Public Property Valor2_DR As Double
    Public Property Coef1_NR As Double
    Public Property Hora1_NR As Double
    Public Property Valor1_NR As Double
    Public Property Coef2_NR As Double
    Public Property Hora2_NR As Double
    Public Property Valor2_NR As Double
#End Region

#Region "Construtores"

    ''' <summary>
    ''' Takes 44 positional arguments, 42 of them Double, so swapping two of them still compiles and
    ''' silently mixes up coefficients, hours and values. Each argument is copied straight into its
    ''' field with no checks.
    ''' </summary>
    Sub New(PKVencHoraExtraordinaria As Integer, FKVencimento As Integer, ValorFixo As Double,
            Coef1D As Double, Hora1D As Double, Valor1D As Double, Coef2D As Double, Hora2D As Double, Valor2D As Double,
            Coef1N As Double, Hora1N As Double, Valor1N As Double, Coef2N As Double, Hora2N As Double, Valor2N As Double,
            ValorFixoR As Double, Coef1DR As Double, Hora1DR As Double, Valor1DR As Double, Coef2DR As Double, Hora2DR As Double, Valor2DR As Double,
            Coef1NR As Double, Hora1NR As Double, Valor1NR As Double, Coef2NR As Double, Hora2NR As Double, Valor2NR As Double,
            Horas1DL As Double, Valor1DL As Double, Horas2DL As Double, Valor2DL As Double, Horas1NL As Double, Valor1NL As Double, Horas2NL As Double, Valor2NL As Double,
            Horas1DLR As Double, Valor1DLR As Double, Horas2DLR As Double, Valor2DLR As Double, Horas1NLR As Double, Valor1NLR As Double, Horas2NLR As Double, Valor2NLR As Double)
        _PK_VencHoraExtraordinaria = PKVencHoraExtraordinaria
        _FK_Vencimento = FKVencimento
        _Valor_Fixo = ValorFixo
        _Coef1_D = Coef1D
        _Hora1_D = Hora1D
        _Valor1_D = Valor1D
        _Coef2_D = Coef2D
        _Hora2_D = Hora2D
        _Valor2_D = Valor2D
        _Coef1_N = Coef1N
        _Hora1_N = Hora1N
        _Valor1_N = Valor1N
        _Coef2_N = Coef2N
        _Hora2_N = Hora2N
        _Valor2_N = Valor2N

        _Valor_FixoR = ValorFixoR
        _Coef1_DR = Coef1DR
        _Hora1_DR = Hora1DR
        _Valor1_DR = Valor1DR
        _Coef2_DR = Coef2DR
        _Hora2_DR = Hora2DR
        _Valor2_DR = Valor2DR
        _Coef1_NR = Coef1NR
        _Hora1_NR = Hora1NR
        _Valor1_NR = Valor1NR
        _Coef2_NR = Coef2NR
        _Hora2_NR = Hora2NR
        _Valor2_NR = Valor2NR

        _Horas1DL = Horas1DL
        _Valor1DL = Valor1DL

        _Horas2DL = Horas2DL
        _Valor2DL = Valor2DL

        _Horas1NL = Horas1NL
        _Valor1NL = Valor1NL

        _Horas2NL = Horas2NL
        _Valor2NL = Valor2NL

        _Horas1DLR = Horas1DLR
        _Valor1DLR = Valor1DLR

        _Horas2DLR = Horas2DLR
        _Valor2DLR = Valor2DLR

        _Horas1NLR = Horas1NLR
        _Valor1NLR = Valor1NLR

        _Horas2NLR = Horas2NLR
        _Valor2NLR = Valor2NLR


    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Returns False only when all 16 hour fields (eight Hora fields and eight L hour fields) are
    ''' zero or negative. One positive hour in any tier, current or retroactive, gives True.
    ''' Coefficients, values and Valor_Fixo are ignored.
    ''' </summary>
    Public Function TemValores() As Boolean
        If Hora1_D <= 0 AndAlso Hora1_DR <= 0 AndAlso Hora1_N <= 0 AndAlso Hora1_NR <= 0 AndAlso Hora2_D <= 0 AndAlso Hora2_DR <= 0 AndAlso Hora2_N <= 0 AndAlso Hora2_NR <= 0 AndAlso
           _Horas1DL <= 0 AndAlso _Horas1DLR <= 0 AndAlso _Horas1NL <= 0 AndAlso _Horas1NLR <= 0 AndAlso _Horas2DL <= 0 AndAlso _Horas2DLR <= 0 AndAlso _Horas2NL <= 0 AndAlso _Horas2NLR <= 0 Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Adds Valor_Fixo, the four current tier values and the four current L values, then passes the
    ''' sum to Arredonda with 2. Retroactive fields are not included.
    ''' </summary>
    Public Function CalculaTotalAbonos() As Double
        Return GLOBAL_.UtilService.Arredonda(Valor_Fixo + Valor1_D + Valor2_D + Valor1_N + Valor2_N +
                                              _Valor1DL + _Valor2DL + _Valor1NL + _Valor2NL, 2)
    End Function

    ''' <summary>
    ''' Same sum as CalculaTotalAbonos but over the R fields, so the two totals never overlap.
    ''' </summary>
    Public Function CalculaTotalAbonosAA() As Double
        Return GLOBAL_.UtilService.Arredonda(Valor_FixoR + Valor1_DR + Valor2_DR + Valor1_NR + Valor2_NR +
                                             _Valor1DLR + _Valor2DLR + _Valor1NLR + _Valor2NLR, 2)
    End Function

    ''' <summary>
    ''' AnosAnteriores selects which set is recalculated and totalled; the other set's values are
    ''' left untouched. Tier fields use ValorHoraNLet and L fields use ValorHoraLet.
    ''' </summary>
    Public Function CalcularValorFinal(ValorHoraLet As Double, ValorHoraNLet As Double, AnosAnteriores As Boolean) As Double
        If AnosAnteriores Then
            _Valor1_DR = CalculaValor(ValorHoraNLet, _Coef1_DR, _Hora1_DR)
            _Valor2_DR = CalculaValor(ValorHoraNLet, _Coef2_DR, _Hora2_DR)
            _Valor1_NR = CalculaValor(ValorHoraNLet, _Coef1_NR, _Hora1_NR)
            _Valor2_NR = CalculaValor(ValorHoraNLet, _Coef2_NR, _Hora2_NR)

            ' Retroactive L hours are multiplied by the retroactive coefficients (Coef1_DR etc.),
            ' not the current ones.
            _Valor1DLR = CalculaValor(ValorHoraLet, _Coef1_DR, _Horas1DLR)
            _Valor2DLR = CalculaValor(ValorHoraLet, _Coef2_DR, _Horas2DLR)
            _Valor1NLR = CalculaValor(ValorHoraLet, _Coef1_NR, _Horas1NLR)
            _Valor2NLR = CalculaValor(ValorHoraLet, _Coef2_NR, _Horas2NLR)

            Return CalculaTotalAbonosAA()
        End If

        ' Current branch: the same eight products over the non-R fields, then CalculaTotalAbonos.
        _Valor1_D = CalculaValor(ValorHoraNLet, _Coef1_D, _Hora1_D)
        _Valor2_D = CalculaValor(ValorHoraNLet, _Coef2_D, _Hora2_D)
        _Valor1_N = CalculaValor(ValorHoraNLet, _Coef1_N, _Hora1_N)
        _Valor2_N = CalculaValor(ValorHoraNLet, _Coef2_N, _Hora2_N)

        _Valor1DL = CalculaValor(ValorHoraLet, _Coef1_D, _Horas1DL)
        _Valor2DL = CalculaValor(ValorHoraLet, _Coef2_D, _Horas2DL)
        _Valor1NL = CalculaValor(ValorHoraLet, _Coef1_N, _Horas1NL)
        _Valor2NL = CalculaValor(ValorHoraLet, _Coef2_N, _Horas2NL)

        Return CalculaTotalAbonos()
    End Function

#End Region

#Region "Shared"

    ''' <summary>
    ''' Multiplies rate, coefficient and hours before passing the product to Arredonda with 2. For
    ''' example, valorHora 10, coef 1.5 and horas 4 give 60. Zero or negative hours give 0 or a
    ''' negative value.
    ''' </summary>
    Public Shared Function CalculaValor(valorHora As Double, coef As Double, horas As Double) As Double
        Return GLOBAL_.UtilService.Arredonda(valorHora * coef * horas, 2)
    End Function

#End Region

End Class
End Namespace
