' Holds one month's retroactive overtime figures: reference periods, index values, sixteen hour
' counts and several monetary amounts. Callers fill these properties and then call CalculaTotais,
' which overwrites _NumHoras and _ValorRetroativo from them, so both are only current after that
' call.
Imports TalroZo.GLOBAL_

Namespace DALDTOs
Public Class DTOHExtraRetroativoMes
    Public Property _PKVencHoraExtraRetroativo As Integer
    Public Property _AnoVencimento As Integer
    Public Property _MesVencimento As Integer
    Public Property _AnoRetroativo As Integer
    Public Property _MesRetroativo As Integer
    Public Property _NomeMesRetroativo As String

    Public Property _IndiceAnterior As Integer
    Public Property _IndiceAtual As Integer

    Public Property _ValorRecebido As Double
    Public Property _VencAtual As Double
    Public Property _NumHoras As Double
    Public Property _ValorRetroativo As Double

    ''' <summary>
    ''' Eight hour counts; CalculaTotais adds them to the eight R-suffixed counts below, all with
    ''' equal weight.
    ''' </summary>
    Public Property _Horas1DL As Double
    Public Property _Horas1DNL As Double
    Public Property _Horas2DL As Double
    Public Property _Horas2DNL As Double
    Public Property _Horas1NL As Double
    Public Property _Horas1NNL As Double
    Public Property _Horas2NL As Double
    Public Property _Horas2NNL As Double

    Public Property _Horas1DLR As Double
    Public Property _Horas1DNLR As Double
    Public Property _Horas2DLR As Double
    Public Property _Horas2DNLR As Double
    Public Property _Horas1NLR As Double
    Public Property _Horas1NNLR As Double
    Public Property _Horas2NLR As Double
    Public Property _Horas2NNLR As Double

    Public Property _RetroativoDiurnas As Double
    Public Property _RetroativoNoturnas As Double
    Public Property _RetroativoDiurnasAA As Double
    Public Property _RetroativoNoturnasAA As Double

    Public Property _ValorPago As Double
    Public Property _ValorRetroativoAnteriores As Double

    ''' <summary>
    ''' Set every hour and amount property before calling, since both results are recomputed from
    ''' them on each call.
    ''' </summary>
    Public Sub CalculaTotais()
        _NumHoras = _Horas1DL + _Horas1DNL + _Horas2DL + _Horas2DNL + _Horas1NL + _Horas1NNL + _Horas2NL + _Horas2NNL +
                    _Horas1DLR + _Horas1DNLR + _Horas2DLR + _Horas2DNLR + _Horas1NLR + _Horas1NNLR + _Horas2NLR + _Horas2NNLR

        ' Zero total hours forces a zero result even when the monetary fields are non-zero.
        If _NumHoras = 0 Then
            _ValorRetroativo = 0
        Else
            ' For example, 100 + 50 + 0 + 0 - 120 - 10 gives 20, passed with 2 to
            ' UtilService.Arredonda; nothing here stops a negative result.
            _ValorRetroativo = UtilService.Arredonda(_RetroativoDiurnas + _RetroativoNoturnas + _RetroativoDiurnasAA +
                               _RetroativoNoturnasAA - _ValorPago - _ValorRetroativoAnteriores, 2)
        End If
    End Sub
End Class
End Namespace
