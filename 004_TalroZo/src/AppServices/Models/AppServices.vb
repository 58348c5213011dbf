' Summary kinds start at 1, so Substituicao is 4. Percentage kinds start at 0.
Namespace AppServices.Models

    Public Enum TipoSumario
        Aula = 1
        Cargo
        Apoio
        Substituicao
    End Enum

    Public Enum TipoPercentagemFaltas
        Nenhum
        MaisMetade
        Excedeu
    End Enum

End Namespace
