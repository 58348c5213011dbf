''' <summary>
''' Lists four modalities with explicit values, Regular = 0 through EFA = 3.
''' </summary>
Public Enum ModalidadeDeEnsino
    Regular = 0
    Profissional = 1
    Recorrente = 2
    EFA = 3
End Enum
