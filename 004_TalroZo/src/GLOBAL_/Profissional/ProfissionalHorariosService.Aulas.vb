Namespace GLOBAL_.Profissional
    Partial Public Class ProfissionalHorariosService

        ''' <summary>
        ''' The lessons of the timetable cells given, one per cell and teacher (cells without a teacher left out), as
        ''' BriteRix's DaHorariosPelosPKs reads them; read before a cell is changed so that the teachers' overtime
        ''' hours can follow it (ImportacaoHorasExtraService.AcompanharAulasProfissional).
        ''' </summary>
        Public Shared Function GetAulasDasCelulas(pksHorario As IEnumerable(Of Integer)) As List(Of BriteRix.DAL.HorariosService.HorarioInovarAlunos)
            ' The cell's own start and end (True): the overtime hours are kept by clock hour.
            Return BriteRix.DAL.HorariosService.DaHorariosPelosPKs(pksHorario, True, True)
        End Function

    End Class
End Namespace
