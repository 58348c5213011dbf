Namespace DALDTOs
''' <summary>
''' The service time a teacher recovers after the career freeze: the days of each period and of the
''' transition, the freeze's count, the laws that apply and the first four progressions (date, index,
''' days).
''' </summary>
Public Class DTOPessoalTempoServRecuperacao

    ''' <summary>
    ''' The day counts of the periods and the freeze are Double, so fractions of a day are kept,
    ''' while each progression's day count below is an Integer.
    ''' </summary>
    Public Property _NumDias1P As Double
    Public Property _NumDias2P As Double
    Public Property _NumDiasTrans As Double
    Public Property _NumDiasArt74 As Double
    Public Property _CalculoCongelamento1P As Double
    Public Property _CalculoCongelamento2P As Double
    ''' <summary>
    ''' There is no parameterless constructor, so each instance receives all 25 values at once;
    ''' nothing in this class derives one value from another or checks the flags against the day
    ''' counts.
    ''' </summary>
    Public Property _BeneficiaDL74 As Boolean
    Public Property _FormacaoB18002577F As Boolean
    Public Property _CumpreModuloArt37ECD As Boolean
    ''' <summary>
    ''' These three further day counts are Double as well, stored as given with no total formed from
    ''' them here.
    ''' </summary>
    Public Property _DiasRemanConcReposicao As Double
    Public Property _DiasEmListaProg57Esc As Double
    Public Property _DiasNaoUtilDescong As Double
    ''' <summary>
    ''' Dates and indexes are held as text exactly as passed; nothing parses them, so an empty or
    ''' odd value stays as it is.
    ''' </summary>
    Public Property _DataB18002577F As String
    ''' <summary>
    ''' The progressions are four fixed slots of date, index and days, filled in that order by the
    ''' constructor; a fifth would need three new properties and three more constructor arguments.
    ''' </summary>
    Public Property _TSProg1TData As String
    Public Property _TSProg1TIndice As String
    Public Property _TSProg1TDias As Integer
    Public Property _TSProg2TData As String
    Public Property _TSProg2TIndice As String
    Public Property _TSProg2TDias As Integer
    Public Property _TSProg3TData As String
    Public Property _TSProg3TIndice As String
    Public Property _TSProg3TDias As Integer
    Public Property _TSProg4TData As String
    Public Property _TSProg4TIndice As String
    Public Property _TSProg4TDias As Integer

    ''' <summary>
    ''' Arguments are positional: the first six and the three after the flags are all Double, and
    ''' each slot repeats String, String, Integer, so a swapped pair compiles without warning. Each
    ''' argument is copied straight into the property of the same name.
    ''' </summary>
    Public Sub New(ByVal NumDias1P As Double, ByVal NumDias2P As Double, ByVal NumDiasTrans As Double, ByVal NumDiasArt74 As Double, ByVal CalculoCongelamento1P As Double, ByVal CalculoCongelamento2P As Double, ByVal BeneficiaDL74 As Boolean, ByVal FormacaoB18002577F As Boolean, ByVal CumpreModuloArt37ECD As Boolean, ByVal DiasRemanConcReposicao As Double, ByVal DiasEmListaProg57Esc As Double, ByVal DiasNaoUtilDescong As Double, ByVal DataB18002577F As String, ByVal TSProg1TData As String, ByVal TSProg1TIndice As String, ByVal TSProg1TDias As Integer, ByVal TSProg2TData As String, ByVal TSProg2TIndice As String, ByVal TSProg2TDias As Integer, ByVal TSProg3TData As String, ByVal TSProg3TIndice As String, ByVal TSProg3TDias As Integer, ByVal TSProg4TData As String, ByVal TSProg4TIndice As String, ByVal TSProg4TDias As Integer)
        Me._NumDias1P = NumDias1P
        Me._NumDias2P = NumDias2P
        Me._NumDiasTrans = NumDiasTrans
        Me._NumDiasArt74 = NumDiasArt74
        Me._CalculoCongelamento1P = CalculoCongelamento1P
        Me._CalculoCongelamento2P = CalculoCongelamento2P
        Me._BeneficiaDL74 = BeneficiaDL74
        Me._FormacaoB18002577F = FormacaoB18002577F
        Me._CumpreModuloArt37ECD = CumpreModuloArt37ECD
        Me._DiasRemanConcReposicao = DiasRemanConcReposicao
        Me._DiasEmListaProg57Esc = DiasEmListaProg57Esc
        Me._DiasNaoUtilDescong = DiasNaoUtilDescong
        Me._DataB18002577F = DataB18002577F
        Me._TSProg1TData = TSProg1TData
        Me._TSProg1TIndice = TSProg1TIndice
        Me._TSProg1TDias = TSProg1TDias
        Me._TSProg2TData = TSProg2TData
        Me._TSProg2TIndice = TSProg2TIndice
        Me._TSProg2TDias = TSProg2TDias
        Me._TSProg3TData = TSProg3TData
        Me._TSProg3TIndice = TSProg3TIndice
        Me._TSProg3TDias = TSProg3TDias
        Me._TSProg4TData = TSProg4TData
        Me._TSProg4TIndice = TSProg4TIndice
        Me._TSProg4TDias = TSProg4TDias
    End Sub

End Class

End Namespace
