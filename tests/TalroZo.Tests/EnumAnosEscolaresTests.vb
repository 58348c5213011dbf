''' <summary>The keys of the school years (EnumAnosEscolares and the names that alias them).</summary>
Public Class EnumAnosEscolaresTests

    <Fact>
    Public Sub YearNOfSchoolIsKeyNPlusFourAndAngolasSecondaryClassesAre75To80()
        ' School year n has key n + 4, running from 5 for the first year to 16 for the twelfth.
        Assert.Equal({5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16},
                     {EnumAnosEscolares.primeiroAno, EnumAnosEscolares.segundoAno, EnumAnosEscolares.terceiroAno, EnumAnosEscolares.quartoAno,
                      EnumAnosEscolares.quintoAno, EnumAnosEscolares.sextoAno, EnumAnosEscolares.setimetoAno, EnumAnosEscolares.oitavoAno,
                      EnumAnosEscolares.nonoAno, EnumAnosEscolares.decimoAno, EnumAnosEscolares.decimoPrimeiroAno, EnumAnosEscolares.decimoSegundoAno}.
                     Select(Function(a) CInt(a)).ToArray())
        ' The classes form their own block from 75 to 80, off the n + 4 rule.
        Assert.Equal({75, 76, 77, 78, 79, 80},
                     {EnumAnosEscolares.quartaClasse, EnumAnosEscolares.quintaClasse, EnumAnosEscolares.sextaClasse,
                      EnumAnosEscolares.setimaClasse, EnumAnosEscolares.oitavaClasse, EnumAnosEscolares.nonaClasse}.Select(Function(a) CInt(a)).ToArray())
        ' EnumAnoEscolar aliases the same keys, with year 7 at 11 and year 12 at 16. The
        ' CuritulumGlobal constants agree: 14 for year 10 and 16 for year 12.
        Assert.Equal(11, CInt(EnumAnoEscolar.AnoEscolar7))
        Assert.Equal(16, CInt(EnumAnoEscolar.AnoEscolar12))
        Assert.Equal(14, CuritulumGlobal.Ensino10AnoCurso)
        Assert.Equal(16, CuritulumGlobal.Secundario12Ano)
    End Sub

End Class
