''' <summary>
''' The kinds of grade an assessment instrument takes (ProfessorTeste.Fk_TipoAvaliacao).
''' </summary>
' Valued as TipoAvaliacaoInstrumentos' ids (2 Classificação, 3 %, 4 Pontos); its two qualitative ids (5, 6) in the order the callers list A5 and A3.
Public Enum TipoDeInstrumentoDeAvaliacao
    Valores = 2
    PorCento = 3
    Pontos = 4
    AvaliacaoQualitativa_A5 = 5
    AvaliacaoQualitativa_A3 = 6
End Enum
