''' <summary>
''' The keys of the school years (D_NomeAnoEscolar, the Fk_Ano of classes and curricular
''' distributions). EnumAnoEscolar and CuritulumGlobal name the same keys.
''' </summary>
''' <remarks>Valued as the majority of files use the keys: year n of basic and secondary school is n + 4 (7º = 11, 10º = 14, 12º = 16); Angola's classes 7ª to 12ª are 75 to 80, as Sige3_36Service maps them.</remarks>
Public Enum EnumAnosEscolares
    primeiroAno = 5
    segundoAno = 6
    terceiroAno = 7
    quartoAno = 8
    quintoAno = 9
    sextoAno = 10
    setimetoAno = 11
    oitavoAno = 12
    nonoAno = 13
    decimoAno = 14
    decimoPrimeiroAno = 15
    decimoSegundoAno = 16
    ' Angola's secondary classes: the first cycle's three (7ª, 8ª, 9ª), read as its SetAno, OitAno
    ' and NonAno columns, then the second cycle's three (10ª, 11ª, 12ª).
    quartaClasse = 75
    quintaClasse = 76
    sextaClasse = 77
    setimaClasse = 78
    oitavaClasse = 79
    nonaClasse = 80
End Enum

''' <summary>
''' The year keys of EnumAnosEscolares under the names the curricular distributions use.
''' </summary>
Public Enum EnumAnoEscolar
    AnoEscolar7 = EnumAnosEscolares.setimetoAno
    AnoEscolar8 = EnumAnosEscolares.oitavoAno
    AnoEscolar9 = EnumAnosEscolares.nonoAno
    AnoEscolar10 = EnumAnosEscolares.decimoAno
    AnoEscolar11 = EnumAnosEscolares.decimoPrimeiroAno
    AnoEscolar12 = EnumAnosEscolares.decimoSegundoAno
End Enum

''' <summary>
''' The year keys of EnumAnosEscolares that the secondary records are looked up by.
''' </summary>
Public NotInheritable Class CuritulumGlobal
    Public Const Ensino10AnoCurso As Integer = EnumAnosEscolares.decimoAno
    Public Const Secundario12Ano As Integer = EnumAnosEscolares.decimoSegundoAno

    Private Sub New()
    End Sub
End Class
