Namespace EnsinoBasico
    ''' <summary>
    ''' The school statistics service (AnaliseService and ProcessarMatriculasService make one); its reads are
    ''' written beside it, in the pieces of the helpers whose callers use them.
    ''' </summary>
    Partial Public Class EstatisticaService
    End Class
End Namespace
