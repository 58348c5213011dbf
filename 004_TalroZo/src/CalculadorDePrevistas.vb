Imports TalroZo.DALDTOs

''' <summary>
''' The lessons planned for a subject's shift (an offer): its time slots in the timetable.
''' </summary>
Public Class CalculadorDePrevistas

    ''' <summary>
    ''' The number of the timetable's slots that belong to the offer idOfertaTurno; each slot is one
    ''' planned lesson. Nothing counts 0.
    ''' </summary>
    Public Shared Function Calcula(horarios As IEnumerable(Of DTOHorario), idOfertaTurno As Integer) As Integer
        If horarios Is Nothing Then Return 0
        Return horarios.Count(Function(h) h.FK_OfertaTurno = idOfertaTurno)
    End Function

End Class
