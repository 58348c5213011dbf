Imports TalroZo.DALDTOs.ProvasEquivFreq

Public Class DTORegistoProvaDisciplinaAlunoTests

    <Fact>
    Public Sub APhaseWithNoFinalGradeIsNotPositive()
        Dim registo As New DTORegistoProvaDisciplinaAluno()
        ' Adds a phase classification whose grade strings are all empty; TemNotaPositiva must then
        ' be False.
        registo.AdicionaClassificacaoDeFase(7, 1, "", "", "", Nothing, True, False)

        Assert.False(registo.TemNotaPositiva())
    End Sub

End Class
