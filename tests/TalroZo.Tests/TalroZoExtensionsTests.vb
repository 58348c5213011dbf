''' <summary>How a term is named, and how text and streams are cut and read (TalroZoExtensions).</summary>
Public Class TalroZoExtensionsTests

    <Fact>
    Public Sub ATermIsNamedInWordsOrShortAndAnInterimOneSaysSo()
        Assert.Equal("Primeiro Período", 1.ToStringPeriodoExtenso())
        Assert.Equal("Segundo Período Intercalar", 2.ToStringPeriodoExtenso(True))
        ' A period number without a name in words falls back to the plain ToStringPeriodo text, as
        ' 5 does here.
        Assert.Equal(5.ToStringPeriodo(), 5.ToStringPeriodoExtenso())
        Assert.Equal("1º P", 1.ToStringPeriodoReduzido())
        Assert.Equal("2º P Int", 2.ToStringPeriodoReduzido(True))
    End Sub

    <Fact>
    Public Sub AStreamLeftAtItsEndIsReadWhole()
        ' After Write the position is at the end, yet AsByteArray still returns all three bytes.
        Dim ms As IO.Stream = New IO.MemoryStream()
        ms.Write(New Byte() {1, 2, 3}, 0, 3)
        Assert.Equal(New Byte() {1, 2, 3}, ms.AsByteArray())
    End Sub

    <Fact>
    Public Sub ASubstringPastTheEndGivesTheTailOrNothing()
        ' A length past the end is cut down to the tail, and a start past the end gives empty text
        ' rather than an exception.
        Assert.Equal("cdef", "abcdef".SafeSubstring(2, 10))
        Assert.Equal("", "abc".SafeSubstring(5, 1))
    End Sub

    <Fact>
    Public Sub TextSplitAtPunctuationKeepsEveryCharacter()
        ' With a limit of 6 the text is cut after each full stop, and no character is lost.
        Assert.Equal({"Ola.", "Adeus.", "Fim"}, "Ola.Adeus.Fim".MidToList(6))
    End Sub

End Class
