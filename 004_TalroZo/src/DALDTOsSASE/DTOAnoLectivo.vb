' Describes a school year: the year as an integer and as text, an active flag, the active period
' number, start and end dates for three periods, and a minimum SASE income value. The constructor
' fills every backing field directly instead of going through the properties.
Namespace DALDTOsSASE
Public Class DTOAnoLectivo

    ''' <summary>
    ''' Explicit backing field for P3_Data_Inicio, whose name differs from the constructor parameter
    ''' and from the other period properties.
    ''' </summary>
    Private _P3_DataInicio As Date

    Public Sub New(ByVal PKAnoLectivo As Integer, ByVal AnoInteiro As Integer, ByVal AnoTexto As String, ByVal AnoActivo As Boolean, ByVal PeriodoActivo As Integer, ByVal P1DataInicio As Date, ByVal P1DataFim As Date, ByVal P2DataInicio As Date, ByVal P2DataFim As Date, ByVal P3DataInicio As Date, ByVal P3DataFim As Date, ByVal ValorMinimoRendimentoSASE As Double)
        _PK_AnoLectivo = PKAnoLectivo
        _Ano_Inteiro = AnoInteiro
        _Ano_Texto = AnoTexto
        _Ano_Activo = AnoActivo
        _Periodo_Activo = PeriodoActivo
        _P1_DataInicio = P1DataInicio
        _P1_DataFim = P1DataFim
        _P2_DataInicio = P2DataInicio
        _P2_DataFim = P2DataFim
        _P3_DataInicio = P3DataInicio
        _P3_DataFim = P3DataFim
        ' VB names are case-insensitive, so this writes the field behind
        ' ValorMinimo_RendimentoSase.
        _ValorMinimo_RendimentoSASE = ValorMinimoRendimentoSASE
    End Sub

    Property PK_AnoLectivo As Integer
    Property Ano_Inteiro As Integer
    Property Ano_Texto As String
    Property Ano_Activo As Boolean
    Property Periodo_Activo As Integer
    Property P1_DataInicio As Date
    Property P1_DataFim As Date
    Property P2_DataInicio As Date
    Property P2_DataFim As Date
    Property P3_Data_Inicio As Date
        Get
            Return _P3_DataInicio
        End Get
        Set(value As Date)
            _P3_DataInicio = value
        End Set
    End Property
    Property P3_DataFim As Date
    Property ValorMinimo_RendimentoSase As Double

End Class
End Namespace
