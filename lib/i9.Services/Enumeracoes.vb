Namespace Enumeracoes

    ''' <summary>The teaching tracks an application serves.</summary>
    Public Enum TiposEnsino
        Regular = 1
        Profissional = 2
        Recorrente = 3
    End Enum

    ''' <summary>The kinds of evaluation whose grades are read.</summary>
    Public Enum TipoAvaliacao
        Intercalares = 3
    End Enum

    ''' <summary>The state of a meeting a guardian asked for.</summary>
    Public Enum EstadoReuniao
        Pedida = 1
        Agendada = 2
        Recusada = 3
    End Enum

End Namespace
