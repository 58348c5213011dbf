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

    ''' <summary>
    ''' The planned lessons of each term of the enrolment line's offer (its Previstas1P to 3P); an unknown
    ''' line gives an empty offer (no figures).
    ''' </summary>
    Public Shared Function GetPrevistaPorIdLinhaMatricula(pkLinhaMatricula As Integer) As InovarDal.DALENSINOBASICO.OfertaTurno
        Dim linha As New InovarDal.DALENSINOBASICO.LinhaMatricula(pkLinhaMatricula)
        Return New InovarDal.DALENSINOBASICO.OfertaTurno(linha.Fk_OfertaTurno)
    End Function

End Class
