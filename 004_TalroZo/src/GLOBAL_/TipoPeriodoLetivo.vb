Namespace GLOBAL_
    ''' <summary>
    ''' The periods of the school year as AnoLectivoService.DaDatasPeriodoAnoLectivo numbers them (1 to 3): the first
    ''' semester starts with the first period and the second ends with the last, so that the two cover the whole year
    ''' whether the school counts semesters or terms.
    ''' </summary>
    Public Enum TipoPeriodoLetivo
        PrimeiroSemestre = 1
        SegundoSemestre = 3
    End Enum
End Namespace
