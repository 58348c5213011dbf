Imports BriteRix.DAL

''' <summary>
''' The numbers and texts of DAL.UtilService that the prints and the records use: numbers in words,
''' rounding and truncating, short names, the author of a change, e-mail addresses and hashes.
''' </summary>
Public Class TextosNumerosTests

    <Fact>
    Public Sub AGradeIsWrittenInPortugueseWords()
        ' PorExtenso2 writes integers in Portuguese words; the cases cover the teens, the round
        ' tens and hundreds that take no "e", and the "cem"/"cento" split, so 100 gives "cem"
        ' while 121 gives "cento e vinte e um".
        Assert.Equal("catorze", UtilService.PorExtenso2(14))
        Assert.Equal("zero", UtilService.PorExtenso2(0))
        Assert.Equal("vinte", UtilService.PorExtenso2(20))
        Assert.Equal("vinte e um", UtilService.PorExtenso2(21))
        Assert.Equal("cem", UtilService.PorExtenso2(100))
        Assert.Equal("cento e vinte e um", UtilService.PorExtenso2(121))
        Assert.Equal("duzentos", UtilService.PorExtenso2(200))
        Assert.Equal("novecentos e noventa e nove", UtilService.PorExtenso2(999))
        ' Outside 0 to 999 999 the digits are kept.
        Assert.Equal("1000000", UtilService.PorExtenso2(1000000))
        ' A negative number is outside the worded range too and comes back as plain digits with
        ' its sign.
        Assert.Equal("-3", UtilService.PorExtenso2(-3))
    End Sub

    <Fact>
    Public Sub AYearIsWrittenWithItsThousands()
        ' Above 999 the thousands are worded first, and a single thousand is "mil", never "um
        ' mil".
        Assert.Equal("mil", UtilService.PorExtenso2(1000))
        Assert.Equal("mil novecentos e noventa e nove", UtilService.PorExtenso2(1999))
        Assert.Equal("dois mil", UtilService.PorExtenso2(2000))
        ' The "e" after "mil" appears when the remainder is under 100 or a round hundred: 2024
        ' (24) and 1100 (100) take it, while 1999 (999) and 21101 (101) do not.
        Assert.Equal("dois mil e vinte e quatro", UtilService.PorExtenso2(2024))
        Assert.Equal("mil e cem", UtilService.PorExtenso2(1100))
        Assert.Equal("vinte e um mil cento e um", UtilService.PorExtenso2(21101))
    End Sub

    <Fact>
    Public Sub RoundingGoesAwayFromZeroAndTruncatingCutsTheDigits()
        ' Arredonda rounds halves away from zero, so 2.5 gives 3 and -2.5 gives -3, where banker's
        ' rounding would give 2 and -2.
        Assert.Equal(3.0, UtilService.Arredonda(2.5, 0))
        Assert.Equal(-3.0, UtilService.Arredonda(-2.5, 0))
        ' ArredondaParaValoresFSE keeps two decimals, rounding the third: 13.456 becomes 13.46.
        Assert.Equal(13.46, UtilService.ArredondaParaValoresFSE(13.456))
        ' F_Truncate drops digits past the given places without rounding, so 13.79 to one place is
        ' 13.7, and a value already at that precision, such as 9.5, is unchanged.
        Assert.Equal(13.7, UtilService.F_Truncate(13.79, 1))
        Assert.Equal(9.5, UtilService.F_Truncate(9.5, 1))
        ' 0.29 * 100 is 28.999999999999996 in binary; the cut still gives 0.29.
        Assert.Equal(0.29, UtilService.F_Truncate(0.29, 2))
    End Sub

    <Fact>
    Public Sub AShortNameIsTheFirstAndLastName()
        ' DaNomeReduzido keeps the first and last words, so the doubled inner space and the
        ' trailing space do not produce empty words.
        Assert.Equal("Ana Silva", UtilService.DaNomeReduzido("Ana  Maria Costa Silva "))
        ' A single word is returned as it is, and Nothing gives an empty string instead of an
        ' error.
        Assert.Equal("Ana", UtilService.DaPrimeiroUltimoNome("Ana"))
        Assert.Equal("", UtilService.DaPrimeiroUltimoNome(Nothing))
        ' StripAccents turns ã and ç into plain letters and keeps case and spaces.
        Assert.Equal("Joao Conceicao", UtilService.StripAccents("João Conceição"))
    End Sub

    <Fact>
    Public Sub TheAuthorOfAChangeFitsTheColumnWithItsIpWhole()
        ' BuildBy joins the user and the IP with one space, and returns that text unchanged when
        ' it fits the limit.
        Assert.Equal("maria 10.0.0.1", UtilService.BuildBy("maria", "10.0.0.1", 50))
        ' 50 characters: the user name is cut so that the address stays whole.
        Dim by = UtilService.BuildBy(New String("x"c, 60), "192.168.100.200", 50)
        ' The 60-character name is cut to 33 characters, so 33 plus the space and the 15-character
        ' address makes 49, within the limit of 50.
        Assert.Equal(49, by.Length)
        Assert.EndsWith(" 192.168.100.200", by)
    End Sub

    <Fact>
    Public Sub TheAuthorOfAChangeNeverPassesTheColumnWhenTheIpIsLonger()
        ' When the space and the address alone pass the limit, the user name is dropped and "
        ' address" is cut to the limit: 10 characters give " 192.168.1".
        Assert.Equal(" 192.168.1", UtilService.BuildBy("ana", "192.168.100.200", 10))
    End Sub

    <Fact>
    Public Sub AnEMailAddressNeedsOneAtSignAndADomainWithADot()
        ' Spaces around the address are trimmed before the check; a domain with no dot, a second
        ' @, an inner space or a second address after ";" all fail, and so do empty and Nothing.
        Assert.True(UtilService.EmailValido(" ana.silva@escola.pt "))
        Assert.False(UtilService.EmailValido("ana.silva@escola"))
        Assert.False(UtilService.EmailValido("ana@silva@escola.pt"))
        Assert.False(UtilService.EmailValido("ana silva@escola.pt"))
        Assert.False(UtilService.EmailValido("a@b.pt;c@d.pt"))
        Assert.False(UtilService.EmailValido(""))
        Assert.False(UtilService.EmailValido(Nothing))
    End Sub

    <Fact>
    Public Sub TheMd5OfATextIsLowerCaseHex()
        ' ToMD5 gives the 32-character lowercase hex digest, and it accepts Nothing, giving a
        ' fixed digest instead of an error.
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", UtilService.ToMD5("abc"))
        Assert.Equal("d41d8cd98f00b204e9800998ecf8427e", UtilService.ToMD5(Nothing))
    End Sub

    <Fact>
    Public Sub WithoutItsKeyTheDailyPasswordIsNeverTheSameTwice()
        ' No appSettings "PasswordDiariaChave" in the tests' config: no password is made that could be guessed.
        Assert.NotEqual(UtilService.GeraPasswordDiaria(), UtilService.GeraPasswordDiaria())
    End Sub

    <Fact>
    Public Sub AMonthIsNamedInPortuguese()
        ' The third argument of DaNomeMes upper-cases the name and keeps the cedilla; month 13 has
        ' no name and gives an empty string.
        Assert.Equal("Março", UtilService.DaNomeMes(3, False, False))
        Assert.Equal("MARÇO", UtilService.DaNomeMes(3, False, True))
        Assert.Equal("", UtilService.DaNomeMes(13, False, False))
    End Sub

    <Fact>
    Public Sub TextForSqlDoublesItsQuotes()
        ' FazTextoSQL doubles each single quote so the text can sit inside an SQL literal, and it
        ' turns Nothing into an empty string.
        Assert.Equal("d''Ávila", UtilService.FazTextoSQL("d'Ávila"))
        Assert.Equal("", UtilService.FazTextoSQL(Nothing))
    End Sub

    <Fact>
    Public Sub TheCurricularYearsOfTheProfessionalCoursesAreNamedByTheirIds()
        ' GetDescricaoAnoCurricular takes an enum member or a raw id: id 15 reads as "11º Ano", id
        ' 16 with the flag set reads as "3º Ano", and id 9 has no name, giving an empty string.
        Assert.Equal("10º Ano", UtilService.GetDescricaoAnoCurricular(AnoCurricular.Décimo, False))
        Assert.Equal("11º Ano", UtilService.GetDescricaoAnoCurricular(15, False))
        Assert.Equal("3º Ano", UtilService.GetDescricaoAnoCurricular(16, True))
        Assert.Equal("", UtilService.GetDescricaoAnoCurricular(9, True))
    End Sub

End Class
