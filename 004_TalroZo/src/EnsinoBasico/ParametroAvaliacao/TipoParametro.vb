' Parameter kinds G (0, "Global") and N (1, "Normal").
Namespace EnsinoBasico.ParametroAvaliacao

    Public Enum TipoParametro

        <ComponentModel.Description("Global")>
        G = 0

        <ComponentModel.Description("Normal")>
        N = 1

    End Enum

End Namespace
