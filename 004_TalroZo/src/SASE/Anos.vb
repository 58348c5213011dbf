Namespace SASE

    ''' <summary>
    ''' The school years' keys (D_NomeAnoEscolar) that SIGE's class years map to, as EnumAnosEscolares values
    ''' them (year n is n + 4).
    ''' </summary>
    Public Enum Anos
        ' The pre-school's first year key, as Sige3_36Service maps pre-school years 1 to 4 to SIGE's P3 to P6.
        Infantario = 1
        Primeiro = EnumAnosEscolares.primeiroAno
        Segundo = EnumAnosEscolares.segundoAno
        Terceiro = EnumAnosEscolares.terceiroAno
        Quarto = EnumAnosEscolares.quartoAno
        Quinto = EnumAnosEscolares.quintoAno
        Sexto = EnumAnosEscolares.sextoAno
        Setimo = EnumAnosEscolares.setimetoAno
        Oitavo = EnumAnosEscolares.oitavoAno
        Nono = EnumAnosEscolares.nonoAno
        Decimo = EnumAnosEscolares.decimoAno
        Decimo_Primeiro = EnumAnosEscolares.decimoPrimeiroAno
        Decimo_Segundo = EnumAnosEscolares.decimoSegundoAno
    End Enum

End Namespace
