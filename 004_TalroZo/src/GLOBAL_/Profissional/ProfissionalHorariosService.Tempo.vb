Namespace GLOBAL_.Profissional
    Partial Public Class ProfissionalHorariosService

        ''' <summary>The lesson period number (TempoLectivo) of a timetable cell; 0 when the cell has none.</summary>
        Public Shared Function GetTempoDoHorario(pkHorario As Integer) As Integer
            Return (New BriteRix.DAL.HorarioData(pkHorario)).TempoLectivo
        End Function

    End Class
End Namespace
