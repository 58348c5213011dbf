Namespace DALDTOs
    ''' <summary>
    ''' One class and shift of a (possibly joint) timetable slot.
    ''' </summary>
    Public Class HorarioDocenteConjuntoTurmasAgrupadas
        Public Property FK_Turma As Integer
        Public Property FK_OfertaTurno As Integer
    End Class
End Namespace
