' Assessment scales numbered 1 to 5, each with a display text in its Description attribute; the
' numbers match GLOBAL_.MISI.TipoAvaliacao member for member.
Namespace EnsinoBasico.TipoAvaliacao

    Public Enum TipoAvaliacao

        <ComponentModel.Description("Níveis (0-5)")>
        Niveis = 1

        <ComponentModel.Description("Valores (0-20)")>
        Valores = 2

        <ComponentModel.Description("Percentagem")>
        Percentagem = 3

        <ComponentModel.Description("Pontos (0-200)")>
        Pontos = 4

        <ComponentModel.Description("Qualitativa")>
        Qualitativa = 5

    End Enum

End Namespace
