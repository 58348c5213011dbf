' Defines four numbered result codes, with zero as the empty result.
Namespace DL54
Public Enum DL54_ResultadoGravacaoAcomodacoes
    Nenhum = 0
    Gravou = 1
    GravouCriouProcesso = 2
    GravouEliminouProcesso = 3
End Enum
End Namespace
