Public Class ValidationResultTests

    <Fact>
    Public Sub AnOutcomeIsValidOrCarriesTheMessageToShow()
        Dim ok = ValidationResult.ValidResult()
        Assert.True(ok.IsValid)
        Assert.Equal("", ok.Message)

        Dim falhou = ValidationResult.NotValidResult("O aluno já está atribuído ao docente.")
        Assert.False(falhou.IsValid)
        Assert.Equal("O aluno já está atribuído ao docente.", falhou.Message)
    End Sub

    <Fact>
    Public Sub ATypedOutcomeKeepsWhatWasProducedAlsoWhenItDidNotPass()
        Dim lidos As New List(Of String) From {"linha 1"}

        Dim ok = ValidationResult(Of List(Of String)).ValidResult(lidos, "1 linha lida")
        Assert.True(ok.IsValid)
        Assert.Same(lidos, ok.ResultObject)
        Assert.Equal("1 linha lida", ok.Message)

        Dim falhou = ValidationResult(Of List(Of String)).NotValidResult("Não existem dados a importar", lidos)
        Assert.False(falhou.IsValid)
        Assert.Same(lidos, falhou.ResultObject)

        Dim comoSimples As ValidationResult = falhou
        Assert.Equal("Não existem dados a importar", comoSimples.Message)
    End Sub

End Class
