Imports IgefeLIB.Services

Public Class PessoalManagerTests

    <Fact>
    Public Sub WithoutTheServiceAddressNothingIsSentAndTheReplyIsAnError()
        ' The method reports through this ByRef message rather than by an exception.
        Dim mensagem As String = Nothing
        Dim ficheiro = IO.Path.GetTempFileName()
        Try
            IO.File.WriteAllText(ficheiro, "{""pessoas"":[]}")
            Call New PessoalManager().EnviarPessoas(ficheiro, "FichPessoal", mensagem)
            ' The message starts with the file label, and no OK status appears while the service
            ' address is unset.
            Assert.StartsWith("FichPessoal: STATUS: ERRO", mensagem)
            Assert.DoesNotContain("STATUS: OK", mensagem)
        Finally
            IO.File.Delete(ficheiro)
        End Try
        Assert.Null(DisciplinasManager.GetDisciplina(101, 10, MilaLia.Core.Shared.AppItem.Profissional))
    End Sub

    <Fact>
    Public Sub AMissingFileIsReportedByName()
        Dim mensagem As String = Nothing
        Call New PessoalManager().EnviarTempoServico("/nao/existe.json", "FichTempoServico", mensagem)
        Assert.Contains("FichTempoServico", mensagem)
        ' For a missing file the status comes first, and the label follows later in the message.
        Assert.StartsWith("STATUS: ERRO", mensagem)
    End Sub

End Class
