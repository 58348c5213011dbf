Namespace EnsinoBasico
    Partial Public Class SumariosService

        ''' <summary>
        ''' The number the summaries of each shift offer start at (OfertaTurno.NumeroInicialSumario, 1
        ''' when unset), for the module classes as for any other: ProfessorServiceNovoLayout's.
        ''' </summary>
        Public Function DaNumeroInicialSumariosModulos(pksOfertaTurno As List(Of Integer)) As Dictionary(Of Integer, Integer)
            Return New ProfessorServiceNovoLayout().DaNumeroInicialSumarios(pksOfertaTurno)
        End Function

        ''' <summary>
        ''' The summaries of the class, shift and subject dated before the day given:
        ''' ProfessorServiceNovoLayout's count.
        ''' </summary>
        Public Function DaNumeroSumariosAte(data As Date, pkTurma As Integer, pkOfertaTurno As Integer, pkDisciplina As Integer) As Integer
            Return New ProfessorServiceNovoLayout().DaNumeroSumariosAte(data, pkTurma, pkOfertaTurno, pkDisciplina)
        End Function

    End Class
End Namespace
