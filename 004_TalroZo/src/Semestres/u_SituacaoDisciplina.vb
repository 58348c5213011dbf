Namespace Semestres
    ''' <summary>
    ''' The situations of a subject's enrolment line (D_SituacaoMatricula keys) the semester sheets
    ''' print instead of a grade: 5, the line the student no longer attends ("NF"), as the sheets'
    ''' compiled neighbours (EB013_ComFaltasTotais, EB079) test it.
    ''' </summary>
    Public Enum u_SituacaoDisciplina
        NaoFrequenta = 5
    End Enum
End Namespace
