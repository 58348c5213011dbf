Namespace EnsinoBasico

    Partial Public Class CurriculosService

        ''' <summary>
        ''' The school's active unofficial courses by teaching level, as AnaliseService lists them.
        ''' </summary>
        Public Function DaListaCursosNaoOficiais(pkEscola As Integer, escolaAcores As Boolean, anoLectivo As Integer) As List(Of DALDTOs.DTOCursos)
            Return New CurriculosServiceNovoLayout().DaListaNivelEnsinoECursos(pkEscola, True, escolaAcores, True, anoLectivo)
        End Function

    End Class

End Namespace
