Namespace DALENSINOBASICO
''' <summary>
''' The situations of an enrolment line (the same keys as D_SituacaoMatricula) that the reports name.
''' </summary>
Partial Public Class LinhaMatricula
    Public Enum EstadoLinhaEnum
        NaoFrequenta = 5
    End Enum
End Class
End Namespace
