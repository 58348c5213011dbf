Namespace InovarProfij
    ''' <summary>
    ''' The levels of an enrolment's absence percentage (MatriculaService.Get_PercentagemFaltas) that raise an
    ''' absence event's importance: half the maximum, and the maximum reached.
    ''' </summary>
    Public Enum CheckPercentagens
        Medio = 50
        Alto = 100
    End Enum
End Namespace
