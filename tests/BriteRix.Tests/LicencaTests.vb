''' <summary>
''' The web licence: what Encrypt writes reads back whole, and a licence that cannot be read is
''' refused (Unlicensed, version 0) instead of being taken for a valid one.
''' </summary>
Public Class LicencaTests

    <Fact>
    Public Sub ALicenceReadsBackAsItWasWritten()
        Dim original As New LicenseWeb(7, New Date(2025, 8, 31), LicenseWeb.State.Licensed, "500123456", "Escola Profissional", LicenseWeb.Application.EnsinoProfissionalWeb)

        Dim lida As New LicenseWeb(original.Encrypt())

        Assert.Equal(7, lida.Version)
        Assert.Equal(New Date(2025, 8, 31), lida.StateEndDate)
        Assert.Equal(LicenseWeb.State.Licensed, lida.LicenseState)
        Assert.Equal("500123456", lida.NIFEscola)
        Assert.Equal("Escola Profissional", lida.SchoolName)
        Assert.Equal(LicenseWeb.Application.EnsinoProfissionalWeb, lida.Aplicacao)
    End Sub

    <Theory>
    <InlineData(Nothing)>
    <InlineData("")>
    <InlineData("não é uma licença")>
    <InlineData("QUJDREVGR0hJSktMTU5PUA==")>
    Public Sub ALicenceThatCannotBeReadIsRefused(texto As String)
        Dim lida As New LicenseWeb(texto)

        Assert.Equal(LicenseWeb.State.Unlicensed, lida.LicenseState)
        Assert.Equal(0, lida.Version)
    End Sub

    <Fact>
    Public Sub ALicenceCutShortIsRefused()
        Dim inteira = New LicenseWeb(3, New Date(2030, 1, 1), LicenseWeb.State.Licensed, "1", "E", LicenseWeb.Application.EnsinoBasicoWeb).Encrypt()

        ' Whole Base64 blocks but not the whole cipher text.
        Dim lida As New LicenseWeb(inteira.Substring(0, inteira.Length - 24))

        Assert.Equal(LicenseWeb.State.Unlicensed, lida.LicenseState)
        Assert.Equal(0, lida.Version)
    End Sub

End Class
