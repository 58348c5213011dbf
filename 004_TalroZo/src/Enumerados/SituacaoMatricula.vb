Namespace Enumerados
    ''' <summary>
    ''' The enrolment situations (D_SituacaoMatricula keys) that the vocational class lists compare a line's
    ''' situation with: 1 the active enrolment, 5 a line the student no longer attends.
    ''' </summary>
    Public Enum SituacaoMatricula
        Activa = 1
        NaoFrequenta = 5
    End Enum
End Namespace
