Namespace BELVONO.V2
    ''' <summary>
    ''' The enrolment situations of the GERE export, by their D_Situacao ids (as BELVONO's D_Situacao lists
    ''' number them); Vazia is the blank choice at the top of the list.
    ''' </summary>
    Public Enum SituacaoMatricula
        Vazia = 0
        Matriculado = 1
        AnuladoMatricula = 2
        Transferido = 3
        ExcluidoPorFaltas = 4
        NaoFrequenta = 5
        AdmitidoExame = 6
        MudouTurma = 7
        Melhoria = 8
        Assistente = 9
        Abandono = 10
        Falecido = 11
    End Enum
End Namespace
