''' <summary>The enumerations of the basic-education data layer.</summary>
Public Class Enumerados_ENSINOBASICO

    ''' <summary>
    ''' The teaching levels of a school year (NomeAnoEscolar.Fk_NivelEnsino), valued as TalroZo's
    ''' EnsinoBasico.NivelEnsino values that level key: "PRE" 1, "Ensino Básico" 62, "Ensino Secundário" 5,
    ''' "Ensino Profissional" 46.
    ''' </summary>
    Public Enum NiveisEnsino
        PreEscolar = 1
        Secundario = 5
        SecundarioProfissional = 46
        ' No file values the adult courses' level: the key EnsinoBasico.NivelEnsino leaves free between
        ' the vocational (46) and the free courses (48).
        CursoEFA = 47
        Basico_3Ciclos = 62
    End Enum

End Class
