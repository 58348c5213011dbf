Imports TalroZo.DALDTOs

Public Class DtoDificuldadesTests

    <Fact>
    Public Sub ADifficultyReportedAndNotClosedCountsAsSupportUnderWay()
        ' With the second date left as Nothing, the difficulty counts as both enrolled and under
        ' way.
        Dim dificuldade As New dtoDificuldades(1, "Leitura", 2, "Português", 3, 4, New Date(2024, 10, 7), Nothing, "")

        Assert.True(dificuldade.alunoInscrito)
        Assert.True(dificuldade.apoioADecorrer)
    End Sub

End Class
