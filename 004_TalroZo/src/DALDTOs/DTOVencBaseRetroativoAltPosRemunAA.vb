' Holds one retroactive row as plain values: a key, year and month with the month's name and
' index, a monthly base amount, a retroactive amount, and six-odd boolean flags. The constructor
' copies its twelve arguments, in order, into the matching properties, and every property stays
' publicly settable afterwards.
Namespace DALDTOs
Public Class DTOVencBaseRetroativoAltPosRemunAA
    Public Property _PKVencBaseRetroativoAA As Integer
    Public Property _AnoRetroativo As Integer
    Public Property _MesRetroativo As Integer
    Public Property _NomeMesRetroativo As String
    Public Property _IndiceMesRetroativo As Integer
    ''' <summary>
    ''' Amounts are Double, so sums of several rows carry binary floating-point rounding.
    ''' </summary>
    Public Property _VencBaseDoMesRetroativo As Double
    Public Property _ValorRetroativo As Double
    Public Property _SubFerias As Boolean
    Public Property _SubNatal As Boolean
    Public Property _ApagarRegisto As Boolean
    Public Property _RegistoManual As Boolean
    Public Property _AlteracaoManual As Boolean
    ''' <summary>
    ''' Arguments are positional with many Integer and Boolean neighbours, so swapping two of them
    ''' at a call site still compiles and silently fills the wrong property.
    ''' </summary>
    Public Sub New(ByVal PKVencBaseRetroativoAA As Integer, ByVal AnoRetroativo As Integer, ByVal MesRetroativo As Integer, ByVal NomeMesRetroativo As String, ByVal IndiceMesRetroativo As Integer, ByVal VencBaseDoMesRetroativo As Double, ByVal ValorRetroativo As Double, ByVal SubFerias As Boolean, ByVal SubNatal As Boolean, ByVal ApagarRegisto As Boolean, ByVal RegistoManual As Boolean, ByVal AlteracaoManual As Boolean)
        _PKVencBaseRetroativoAA = PKVencBaseRetroativoAA
        _AnoRetroativo = AnoRetroativo
        _MesRetroativo = MesRetroativo
        _NomeMesRetroativo = NomeMesRetroativo
        _IndiceMesRetroativo = IndiceMesRetroativo
        _VencBaseDoMesRetroativo = VencBaseDoMesRetroativo
        _ValorRetroativo = ValorRetroativo
        _SubFerias = SubFerias
        _SubNatal = SubNatal
        _ApagarRegisto = ApagarRegisto
        _RegistoManual = RegistoManual
        _AlteracaoManual = AlteracaoManual
    End Sub
End Class
End Namespace
