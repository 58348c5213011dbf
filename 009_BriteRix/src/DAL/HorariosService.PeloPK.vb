Namespace DAL
Partial Public Class HorariosService

    ''' <summary>
    ''' One timetable cell by its key (the first of its rows, one per teacher), as
    ''' DaHorariosPelosPKs reads it; Nothing when there is none.
    ''' </summary>
    Public Shared Function DaHorarioPeloPK(pkHorario As Integer, SumariosPorHoraInicioFim As Boolean) As HorarioInovarAlunos
        Return DaHorariosPelosPKs({pkHorario}, SumariosPorHoraInicioFim, False).FirstOrDefault()
    End Function

End Class
End Namespace
