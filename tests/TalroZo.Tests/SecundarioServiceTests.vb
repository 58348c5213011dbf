Imports TalroZo.EnsinoSecundario

Public Class SecundarioServiceTests

    <Fact>
    Public Sub TheExamWeighsTwentyFiveForStudentsWhoBeganTheTenthFrom2018()
        ' The year the tenth grade began picks the exam weight: 30 before 2018, 25 from then on,
        ' and 25 also when the year is 0.
        Assert.Equal(30, SecundarioService.PonderacaoExame(2017))
        Assert.Equal(25, SecundarioService.PonderacaoExame(2018))
        Assert.Equal(25, SecundarioService.PonderacaoExame(0))
    End Sub

    <Fact>
    Public Sub OnlyMarksBelowTenAreNegative()
        ' Marks are text, and a comma decimal such as "9,5" is read as below ten. A letter or
        ' empty text is never negative.
        Assert.True(SecundarioService.NotaNegativa("9"))
        Assert.True(SecundarioService.NotaNegativa("9,5"))
        Assert.False(SecundarioService.NotaNegativa("10"))
        Assert.False(SecundarioService.NotaNegativa("E"))
        Assert.False(SecundarioService.NotaNegativa(""))

        ' Year codes 14, 15 and 16 select the tenth-, eleventh- and twelfth-year marks.
        Dim n As New DALDTOs.DTOHabilitacoesSecundarioNotasComCores With {.Nota10_Ano = "12", .Nota11_Ano = "8", .Nota12_Ano = "15"}
        Assert.Equal({"12", "8", "15"}, {14, 15, 16}.Select(Function(a) SecundarioService.NotaDoAno(n, a)).ToArray())
    End Sub

    <Fact>
    Public Sub TheClassValidationsTransitionLeavesCurricularComplementsOutAndNeedsAYear()
        ' A curricular complement below 10 never fails the year; no year asked gives no transition.
        Dim complemento As New DALDTOs.DTOHabilitacoesSecundarioNotasComCores With {.CompCurricular = True, .Nota10_Ano = "5"}
        Assert.True(New SecundarioService().CalculaTransicaoDeAno({complemento}.ToList(), 1, New List(Of Integer) From {14}))
        ' With the same record and no year in the list, the result is False.
        Assert.False(New SecundarioService().CalculaTransicaoDeAno({complemento}.ToList(), 1, New List(Of Integer)))
    End Sub

End Class
