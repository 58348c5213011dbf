Imports galnevex.endpoint.api
Imports MilaLia.Core.Shared

Public Class LigacoesAutoServiceTests

    <Fact>
    Public Sub BuildKey_NamesTheAppByItsDescription()
        Assert.Equal("i9.endepoint.api::2018::Profissional", LigacoesAutoService.BuildKey(AppItem.Profissional))
    End Sub

    <Fact>
    Public Sub SaveEnderecosWithValidation_InvalidUrls_AreReturnedBeforeAnyStoreCall()
        ' No SQL Server here: reaching the store would throw, so a returned list shows the save stopped first.
        Dim lig As New LigacoesAutomaticas With {.lEnderecos = New List(Of Endereco) From {
            New Endereco With {.AppId = AppItem.Profissional, .URL = "http://localhost/profissional"},
            New Endereco With {.AppId = AppItem.Alunos, .URL = "not an address"}}}

        Dim invalid = LigacoesAutoService.SaveEnderecosWithValidation(AppItem.MilaLia, lig)

        Assert.Equal(New List(Of String) From {"not an address"}, invalid)
    End Sub

End Class
