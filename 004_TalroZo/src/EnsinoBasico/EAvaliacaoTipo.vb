Namespace EnsinoBasico
    ''' <summary>
    ''' The grading types a grade scale is checked against (FK_TipoAvaliacao, the same numbers as
    ''' DTOAvaliacaoClassificacao.IsQuantitative and IsQualitative): levels 1 to 5, and qualitative.
    ''' </summary>
    Public Enum EAvaliacaoTipo
        Quantitative = 1
        Qualitative = 5
    End Enum
End Namespace
