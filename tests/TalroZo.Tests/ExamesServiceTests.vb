Imports TalroZo.EnsinoBasico

Public Class ExamesServiceTests

    <Fact>
    Public Sub TheFinalMarkWeighsTheThirdTermSeventyAndTheExamThirty()
        ' CI 3, exam 57% (level 3 in the first call, 72% level 4 in the second): 0.7*3 + 0.3*4 = 3.3, rounded 3.
        Assert.Equal("3", ExamesService.GetFinalScoreParaEncerramento("3", "57", "72", False, 4, False, 2019, False, False, False, False, False, 5, 1))
        ' CI 4 and exam level 5: 4.3 gives 4; CI 2 and level 5: 2.9 gives 3.
        Assert.Equal("4", ExamesService.GetFinalScoreParaEncerramento("4", "95", "", False, 4, False, 2019, False, False, False, False, False, 5, 1))
        Assert.Equal("3", ExamesService.GetFinalScoreParaEncerramento("2", "95", "", False, 4, False, 2019, False, False, False, False, False, 5, 1))
    End Sub

    <Fact>
    Public Sub ExemptStudentsKeepTheTermMarkAndExternalOnesTakeTheExam()
        ' With the first flag after the year set, CI 2 stands despite an exam of 95. The third
        ' flag alone also keeps it, but adding the fifth lets the exam in, giving the 3 of the
        ' weighted case.
        Assert.Equal("2", ExamesService.GetFinalScoreParaEncerramento("2", "95", "", False, 4, False, 2019, True, False, False, False, False, 5, 1))
        Assert.Equal("2", ExamesService.GetFinalScoreParaEncerramento("2", "95", "", False, 4, False, 2019, False, False, True, False, False, 5, 1))
        Assert.Equal("3", ExamesService.GetFinalScoreParaEncerramento("2", "95", "", False, 4, False, 2019, False, False, True, False, True, 5, 1))
        ' With the flag before the year set and no CI, the result is the exam's level 5 alone.
        Assert.Equal("5", ExamesService.GetFinalScoreParaEncerramento("", "95", "", False, 4, True, 2019, False, False, False, False, False, 5, 1))
        ' No exam keeps the term mark; no term mark gives no final mark.
        Assert.Equal("4", ExamesService.GetFinalScoreParaEncerramento("4", "", "", False, 4, False, 2019, False, False, False, False, False, 5, 1))
        ' A CI of -- is not a grade and gives -1, even with an exam of 60.
        Assert.Equal("-1", ExamesService.GetFinalScoreParaEncerramento("--", "60", "", False, 4, False, 2019, False, False, False, False, False, 5, 1))
    End Sub

    <Fact>
    Public Sub TheExamLevelComesFromTheBetterCallsPercentage()
        ' Below 20 gives 1, 20 to 49 gives 2, 50 starts level 3, 89 is still 4, and 90 gives 5.
        Assert.Equal({1, 2, 2, 3, 4, 5}, {0, 20, 49, 50, 89, 90}.Select(Function(p) ExamesService.NivelDaPercentagem(p)).ToArray())
        ' The better call counts: 71 beats 45 and lands in level 4. Two empty calls give -1.
        Assert.Equal(4, ExamesService.GetScoreByCallsAndDiscipline("45", "71", 4, 2019, 5, False))
        Assert.Equal(-1, ExamesService.GetScoreByCallsAndDiscipline("", "", 4, 2019, 5, False))
    End Sub

    <Fact>
    Public Sub APiefStudentsMarkIsOfTheLastTermWithOne()
        ' With the first flag True, -- counts as no grade, so term 2 is the last with one, and its
        ' grade 4 is returned. When the flag is False, or nothing is entered, the result is term
        ' 3.
        Assert.Equal(2, ExamesService.DaUltimoPeriodoComNotas(True, "3", "4", "--"))
        Assert.Equal("4", ExamesService.DaUltimaNotaPeriodo(True, "3", "4", ""))
        Assert.Equal(3, ExamesService.DaUltimoPeriodoComNotas(False, "3", "4", ""))
        Assert.Equal(3, ExamesService.DaUltimoPeriodoComNotas(True, "", "", ""))
    End Sub

End Class
