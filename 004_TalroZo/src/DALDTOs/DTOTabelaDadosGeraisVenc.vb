' Holds general salary parameters from one row: the meal subsidy, three index-100 bases,
' Valor_AbonoFalhas with its IRS exemption value, eight coefficients, two schedule values and a
' single-parent figure. The only constructor takes all eighteen values in declaration order and
' writes them straight in, so every instance is fully populated when it is created.
Namespace DALDTOs
Public Class DTOTabelaDadosGeraisVenc
    Public Property PK_TabelaGeral As Integer
    Public Property Subsidio_Refeicao As Double
    Public Property Indice100_Docentes As Double
    Public Property Indice100_NDocentes As Double
    Public Property Indice100_HorasExtras As Double
    Public Property Valor_AbonoFalhas As Double
    Public Property AbonoFalhas_ValorIsencaoIRS As Double
    ''' <summary>
    ''' The eight coefficients form a grid split by D or ND, by 1 or 2, and by Diurno or Nocturno.
    ''' The constructor parameters follow the same order, so an argument in the wrong place lands in
    ''' a sibling coefficient with no compile error.
    ''' </summary>
    Public Property CoefD_1Diurno As Double
    Public Property CoefD_2Diurno As Double
    Public Property CoefD_1Nocturno As Double
    Public Property CoefD_2Nocturno As Double
    Public Property CoefND_1Diurno As Double
    Public Property CoefND_2Diurno As Double
    Public Property CoefND_1Nocturno As Double
    Public Property CoefND_2Nocturno As Double
    Public Property Horario_Docente As Double
    Public Property Familias_Monoparentais As Double
    ''' <summary>
    ''' This is the only property with a leading underscore, so the constructor's
    ''' Me._HorarioNaoDocente sets the property itself. The other Me._ names reach auto-property
    ''' backing fields.
    ''' </summary>
    Public Property _HorarioNaoDocente As Double

    ''' <summary>
    ''' Declaring this constructor removes the implicit parameterless one, so an instance cannot be
    ''' created without arguments.
    ''' </summary>
    Sub New(PKTabelaGeral As Integer,
               SubsidioRefeicao As Double,
               Indice100Docentes As Double,
               Indice100NDocentes As Double,
               Indice100HorasExtras As Double,
               ValorAbonoFalhas As Double,
               AbonoFalhasValorIsencaoIRS As Double,
               CoefD1Diurno As Double,
               CoefD2Diurno As Double,
               CoefD1Nocturno As Double,
               CoefD2Nocturno As Double,
               CoefND1Diurno As Double,
               CoefND2Diurno As Double,
               CoefND1Nocturno As Double,
               CoefND2Nocturno As Double,
               HorarioDocente As Double,
               FamiliasMonoparentais As Double,
               HorarioNaoDocente As Double)

        Me._PK_TabelaGeral = PKTabelaGeral
        Me._Subsidio_Refeicao = SubsidioRefeicao
        Me._Indice100_Docentes = Indice100Docentes
        Me._Indice100_NDocentes = Indice100NDocentes
        Me._Indice100_HorasExtras = Indice100HorasExtras
        Me._Valor_AbonoFalhas = ValorAbonoFalhas
        Me._AbonoFalhas_ValorIsencaoIRS = AbonoFalhasValorIsencaoIRS
        Me._CoefD_1Diurno = CoefD1Diurno
        Me._CoefD_2Diurno = CoefD2Diurno
        Me._CoefD_1Nocturno = CoefD1Nocturno
        Me._CoefD_2Nocturno = CoefD2Nocturno
        Me._CoefND_1Diurno = CoefND1Diurno
        Me._CoefND_2Diurno = CoefND2Diurno
        Me._CoefND_1Nocturno = CoefND1Nocturno
        Me._CoefND_2Nocturno = CoefND2Nocturno
        Me._Horario_Docente = HorarioDocente
        Me._Familias_Monoparentais = FamiliasMonoparentais
        Me._HorarioNaoDocente = HorarioNaoDocente
    End Sub
End Class
End Namespace
