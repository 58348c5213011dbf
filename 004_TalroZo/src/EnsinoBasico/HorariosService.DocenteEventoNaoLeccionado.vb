Namespace EnsinoBasico
    Partial Public Class HorariosService

        ''' <summary>
        ''' A teacher of a class's subject who does not teach one of its timetable lessons
        ''' (ProfisionalService.DaDocentesQueNaoLecionamAlgumEventoNoHorarioDuranteOIntervalo).
        ''' </summary>
        Public Class DocenteEventoNaoLeccionado
            Public Property Dia As Date
            Public Property HoraInicio As String
            Public Property HoraTermo As String
            Public Property Professor As String
            Public Property Disciplina As String
        End Class

    End Class
End Namespace
