' Evaluation entry kinds with explicit numeric values 0 to 9, so reordering members leaves each
' numeric value unchanged.
Namespace Semestres
    Public Enum TiposDeAvaliacaoAPI
        Avaliacao = 0
        AvaliacaoAlinea = 1
        SinteseDescritiva = 2
        Proposta = 3
        Instrumento = 4
        ApreciacaoGlobal = 5
        MedidasDeApoio = 6
        SinteseProfissionalDificuldade = 7
        SinteseProfissionalEstrategia = 8
        SinteseProfissionalObservacao = 9
    End Enum
End Namespace
