''' <summary>The identity document types offered for students (GLOBAL_.TipoIdentificacaoService).</summary>
Public Class TipoIdentificacaoServiceTests

    <Fact>
    Public Sub EachStudentIdentityTypeKeepsTheKeyItIsStoredUnder()
        ' The keys are the ones TipoIdentificacaoEnum gives the stored documents (Outro is 9).
        For Each Tipo In New GLOBAL_.TipoIdentificacaoService().DaListaTiposIdentificacaoAlunos()
            Assert.Equal(Tipo.Designacao, EnsinoBasico.UtilService.DaTipoIdentificacao(Tipo.Pk_TipoIdentificacao))
        Next
    End Sub

End Class
