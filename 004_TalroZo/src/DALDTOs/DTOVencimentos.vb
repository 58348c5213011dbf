' Two plain data containers with no logic of their own. The first holds many counts, amounts and
' percentages plus a list of DTOVencimentoFaltasDescontar items. The second holds a few amounts,
' and both carry an FK_Vencimento key. Each is filled in one step by a positional constructor that
' copies every argument into a property. All properties stay publicly writable afterwards, so
' nothing checks or guards the values once an object exists.
Namespace DALDTOs
''' <summary>
''' Counts (months, days, tempos) are Integer while totals and the per-percentage-band figures are
''' Double; no property is derived from another, so the caller must supply consistent totals.
''' </summary>
Public Class DTOVencDoenca

    Public Property PK_VencimentoDoenca As Integer
    Public Property FK_Vencimento As Integer
    Public Property Meses_Doenca As Integer
    Public Property Dias_Doenca As Integer
    Public Property Tempos_Doenca As Integer
    Public Property Total_Doenca As Double
    Public Property PerdaVenc_Dias As Integer
    Public Property PerdaVenc_Tempos As Integer
    Public Property PerdaVenc_Total As Double
    Public Property RecupVenc_Dias As Integer
    Public Property RecupVenc_Tempos As Integer
    Public Property RecupVenc_Percentagem As Double
    Public Property RecupVenc_Total As Double
    ''' <summary>
    ''' Each band (ZeroPerc, 90Perc, 100Perc) has the same three Double fields: a day count, a value
    ''' and a final value, filled from the matching constructor arguments.
    ''' </summary>
    Public Property Dias_ZeroPerc As Double
    Public Property ValorDias_ZeroPerc As Double
    Public Property ValorFinalDias_ZeroPerc As Double
    Public Property Dias_90Perc As Double
    Public Property ValorDias_90Perc As Double
    Public Property ValorFinalDias_90Perc As Double
    Public Property Dias_100Perc As Double
    Public Property ValorDias_100Perc As Double
    Public Property ValorFinalDias_100Perc As Double
    ''' <summary>
    ''' The R-suffixed group repeats the names and types of the group above and is filled from its
    ''' own R-suffixed arguments, independently of the unsuffixed values.
    ''' </summary>
    Public Property Meses_DoencaR As Integer
    Public Property Dias_DoencaR As Integer
    Public Property Tempos_DoencaR As Integer
    Public Property Total_DoencaR As Double
    Public Property PerdaVenc_DiasR As Integer
    Public Property PerdaVenc_TemposR As Integer
    Public Property PerdaVenc_TotalR As Double
    Public Property RecupVenc_DiasR As Integer
    Public Property RecupVenc_TemposR As Integer
    Public Property RecupVenc_PercentagemR As Double
    Public Property RecupVenc_TotalR As Double

    ''' <summary>
    ''' These properties' names start with an underscore, so the constructor's assignments to them
    ''' go through the property setter rather than a backing field; the effect is the same.
    ''' </summary>
    Public Property _MesesRetroativoAno As Integer
    Public Property _DiasRetroativoAno As Integer
    Public Property _TosybeNiaativoAno As Double

    ''' <summary>
    ''' The constructor stores the caller's list reference as is, without copying it, so changes
    ''' made through either reference are seen by both; Nothing is accepted unchecked.
    ''' </summary>
    Public Property ListaFaltas_Doenca As List(Of DTOVencimentoFaltasDescontar)

    ''' <summary>
    ''' All 37 arguments are positional and many neighbours share a type, so swapping two of them
    ''' still compiles and silently puts values in the wrong properties.
    ''' </summary>
    Public Sub New(PKVencimentoDoenca As Integer, FKVencimento As Integer, MesesDoenca As Integer, DiasDoenca As Integer, TemposDoenca As Integer, TotalDoenca As Double, PerdaVencDias As Integer, PerdaVencTempos As Integer, PerdaVencTotal As Double, RecupVencDias As Integer, RecupVencTempos As Integer, RecupVencPercentagem As Integer, RecupVencTotal As Double, DiasZeroPerc As Double, ValorDiasZeroPerc As Double, ValorFinalDiasZeroPerc As Double, Dias90Perc As Double, ValorDias90Perc As Double, ValorFinalDias90Perc As Double, Dias100Perc As Double, ValorDias100Perc As Double, ValorFinalDias100Perc As Double, MesesDoencaR As Integer, DiasDoencaR As Integer, TemposDoencaR As Integer, TotalDoencaR As Double, PerdaVencDiasR As Integer, PerdaVencTemposR As Integer, PerdaVencTotalR As Double, RecupVencDiasR As Integer, RecupVencTemposR As Integer, RecupVencPercentagemR As Integer, RecupVencTotalR As Double, MesesRetroativoAno As Integer, DiasRetroativoAno As Integer, TosybeNiaativoAno As Double,
                   ListaFaltasDoenca As List(Of DTOVencimentoFaltasDescontar))

        _PK_VencimentoDoenca = PKVencimentoDoenca
        _FK_Vencimento = FKVencimento
        _Meses_Doenca = MesesDoenca
        _Dias_Doenca = DiasDoenca
        _Tempos_Doenca = TemposDoenca
        _Total_Doenca = TotalDoenca
        _PerdaVenc_Dias = PerdaVencDias
        _PerdaVenc_Tempos = PerdaVencTempos
        _PerdaVenc_Total = PerdaVencTotal
        _RecupVenc_Dias = RecupVencDias
        _RecupVenc_Tempos = RecupVencTempos
        ' RecupVencPercentagem and RecupVencPercentagemR are declared Integer here although the
        ' properties are Double, so through this constructor they only ever hold whole numbers.
        _RecupVenc_Percentagem = RecupVencPercentagem
        _RecupVenc_Total = RecupVencTotal
        _Dias_ZeroPerc = DiasZeroPerc
        _ValorDias_ZeroPerc = ValorDiasZeroPerc
        _ValorFinalDias_ZeroPerc = ValorFinalDiasZeroPerc
        _Dias_90Perc = Dias90Perc
        _ValorDias_90Perc = ValorDias90Perc
        _ValorFinalDias_90Perc = ValorFinalDias90Perc
        _Dias_100Perc = Dias100Perc
        _ValorDias_100Perc = ValorDias100Perc
        _ValorFinalDias_100Perc = ValorFinalDias100Perc
        _Meses_DoencaR = MesesDoencaR
        _Dias_DoencaR = DiasDoencaR
        _Tempos_DoencaR = TemposDoencaR
        _Total_DoencaR = TotalDoencaR
        _PerdaVenc_DiasR = PerdaVencDiasR
        _PerdaVenc_TemposR = PerdaVencTemposR
        _PerdaVenc_TotalR = PerdaVencTotalR
        _RecupVenc_DiasR = RecupVencDiasR
        _RecupVenc_TemposR = RecupVencTemposR
        _RecupVenc_PercentagemR = RecupVencPercentagemR
        _RecupVenc_TotalR = RecupVencTotalR

        _MesesRetroativoAno = MesesRetroativoAno
        _DiasRetroativoAno = DiasRetroativoAno
        _TosybeNiaativoAno = TosybeNiaativoAno

        ' Assigning the list parameter keeps the same List instance rather than making a copy.
        _ListaFaltas_Doenca = ListaFaltasDoenca
    End Sub

End Class

''' <summary>
''' One entry per FK_Tipo under a given FK_Vencimento, holding an abono value, a fixed value and its
''' R counterpart, a base value, and an absence count with its total.
''' </summary>
Public Class DTOVencGratificacaoSuplemento
    Public Property PK_VencGratificacaoSuplemento As Integer
    Public Property FK_Vencimento As Integer
    Public Property FK_Tipo As Integer
    Public Property Valor_Abono As Double

    Public Property Valor_Fixo As Double
    Public Property Valor_FixoR As Double
    ''' <summary>
    ''' These underscore-prefixed properties are set through their setters in the constructor, while
    ''' the others are written through their backing fields.
    ''' </summary>
    Public Property _ValorBaseGS As Double
    Public Property _DiasFaltas As Double
    Public Property _ValorTotalFaltas As Double

    ''' <summary>
    ''' Arguments map one-to-one, in declaration order, onto the nine properties; there is no
    ''' parameterless constructor.
    ''' </summary>
    Public Sub New(PKVencGratificacaoSuplemento As Integer, FKVencimento As Integer, FKTipo As Integer, ValorAbono As Double, ValorFixo As Double, ValorFixoR As Double, ValorBaseGS As Double, DiasFaltas As Double, ValorTotalFaltas As Double)
        _PK_VencGratificacaoSuplemento = PKVencGratificacaoSuplemento
        _FK_Vencimento = FKVencimento
        _FK_Tipo = FKTipo
        _Valor_Abono = ValorAbono
        _Valor_Fixo = ValorFixo
        _Valor_FixoR = ValorFixoR
        _ValorBaseGS = ValorBaseGS
        _DiasFaltas = DiasFaltas
        _ValorTotalFaltas = ValorTotalFaltas
    End Sub
End Class

End Namespace
