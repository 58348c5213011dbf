Namespace EnsinoSecundario
    ''' <summary>
    ''' The secondary school years as enrolments store them (Fk_Nivel / Fk_Ano 14, 15 and 16).
    ''' </summary>
    Public Enum TipoNivel
        Secundario_10_Ano = 14
        Secundario_11_Ano = 15
        Secundario_12_Ano = 16
    End Enum
End Namespace
