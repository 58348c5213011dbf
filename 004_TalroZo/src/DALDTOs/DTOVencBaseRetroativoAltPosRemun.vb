Namespace DALDTOs
''' <summary>
''' One month's retroactive pay from a change of pay position: the month, its index and base pay, what
''' was paid, the difference owed and the holiday/Christmas subsidy, strike and bond details.
''' </summary>
Public Class DTOVencBaseRetroativoAltPosRemun

    ''' <summary>
    ''' One class serves all three retroactive lists of DTOVencRubricaPrincipal
    ''' (_LRetroativosAltPosRemun, _LRetroativosAltPosRemunAA and _LRetroativosVencBaseAA), and a
    ''' row has no field naming its list, so a row taken out of its list cannot tell which one it
    ''' came from.
    ''' </summary>
    Public Property _PKVencBaseRetroativoAA As Integer
    Public Property _AnoRetroativo As Integer
    Public Property _MesRetroativo As Integer
    ''' <summary>
    ''' _NomeMesRetroativo is stored as passed beside _MesRetroativo and is not derived from it, so
    ''' the two agree only if the caller keeps them in step.
    ''' </summary>
    Public Property _NomeMesRetroativo As String
    Public Property _IndiceMesRetroativo As Integer
    Public Property _VencRecebidoMesRetroativo As Double
    Public Property _VencBaseAtual As Double
    Public Property _NumeroDiasVenc As Double
    Public Property _ValorRetroativo As Double
    Public Property _SubFerias As Boolean
    Public Property _SubNatal As Boolean
    Public Property _ApagarRegisto As Boolean
    Public Property _RegistoManual As Boolean
    Public Property _AlteracaoManual As Boolean
    Public Property _AnosAnteriores As Boolean
    Public Property _NumDiasGreve As Double
    Public Property _NumTemposHorasGreve As Double
    Public Property _MudouSSCGA As Boolean
    Public Property _HorarioIncompleto As Boolean

    ''' <summary>
    ''' There is no parameterless constructor, so every instance needs all 19 values, each copied
    ''' unchecked into the like-named property in declaration order. Six Booleans run together from
    ''' SubFerias to AnosAnteriores, and MudouSSCGA and HorarioIncompleto follow two Doubles, so a
    ''' transposed positional argument still compiles and lands in the wrong field.
    ''' </summary>
    Public Sub New(ByVal PKVencBaseRetroativoAA As Integer, ByVal AnoRetroativo As Integer, ByVal MesRetroativo As Integer, ByVal NomeMesRetroativo As String, ByVal IndiceMesRetroativo As Integer, ByVal VencRecebidoMesRetroativo As Double, ByVal VencBaseAtual As Double, ByVal NumeroDiasVenc As Double, ByVal ValorRetroativo As Double, ByVal SubFerias As Boolean, ByVal SubNatal As Boolean, ByVal ApagarRegisto As Boolean, ByVal RegistoManual As Boolean, ByVal AlteracaoManual As Boolean, ByVal AnosAnteriores As Boolean, ByVal NumDiasGreve As Double, ByVal NumTemposHorasGreve As Double, ByVal MudouSSCGA As Boolean, ByVal HorarioIncompleto As Boolean)
        Me._PKVencBaseRetroativoAA = PKVencBaseRetroativoAA
        Me._AnoRetroativo = AnoRetroativo
        Me._MesRetroativo = MesRetroativo
        Me._NomeMesRetroativo = NomeMesRetroativo
        Me._IndiceMesRetroativo = IndiceMesRetroativo
        Me._VencRecebidoMesRetroativo = VencRecebidoMesRetroativo
        Me._VencBaseAtual = VencBaseAtual
        Me._NumeroDiasVenc = NumeroDiasVenc
        Me._ValorRetroativo = ValorRetroativo
        Me._SubFerias = SubFerias
        Me._SubNatal = SubNatal
        Me._ApagarRegisto = ApagarRegisto
        Me._RegistoManual = RegistoManual
        Me._AlteracaoManual = AlteracaoManual
        Me._AnosAnteriores = AnosAnteriores
        Me._NumDiasGreve = NumDiasGreve
        Me._NumTemposHorasGreve = NumTemposHorasGreve
        Me._MudouSSCGA = MudouSSCGA
        Me._HorarioIncompleto = HorarioIncompleto
    End Sub

End Class

End Namespace
