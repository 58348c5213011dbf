Imports TalroZo.CalculoAverbSecundario

Public Class CalculoAverbSecundarioTests

    <Fact>
    Public Sub TheInternalGradeOfASubjectIsTheRoundedAverageOfItsYears()
        ' (12 + 13 + 15) / 3 = 13.33. The fourth argument sets the decimal places kept, giving
        ' 13.0 at zero places and 13.3 at one.
        Assert.Equal(13.0, MatrizSecCH.CalculaCIFDaDisciplina("12", "13", "15", 0, 3))
        Assert.Equal(13.3, MatrizSecCH.CalculaCIFDaDisciplina("12", "13", "15", 1, 3))
        ' A year marked E is not expected; a year without its grade gives no internal grade.
        Assert.Equal(14.0, MatrizSecCH.CalculaCIFDaDisciplina("E", "13", "15", 0, 3))
        ' In the E case above, (13 + 15) / 2 = 14: the marked year leaves the average. An empty
        ' grade instead makes the whole result 0.0.
        Assert.Equal(0.0, MatrizSecCH.CalculaCIFDaDisciplina("12", "", "15", 0, 3))
    End Sub

    <Fact>
    Public Sub TheExamWeighsThirtyOrTwentyFivePerCentOfTheFinalGrade()
        ' 0.7 × 14 + 0.3 × 4 = 11.0. With True the weights become 0.75 and 0.25, so 10.5 + 1 =
        ' 11.5, which rounds to 12.
        Assert.Equal(11, MatrizSecCH.CalculaCFDComExame(14D, 4D))
        Assert.Equal(12, MatrizSecCH.CalculaCFDComExame(14D, 4D, True))
        ' The internal grade is rounded to a whole grade before it is weighed.
        Assert.Equal(13, MatrizSecCH.CalculaCFDComExame(13.4D, 14D))
    End Sub

    <Theory>
    <InlineData(Anos.Onze, 0, 0, AverbFinalMatricula.Transita)>
    <InlineData(Anos.Doze, 0, 0, AverbFinalMatricula.Concluiu)>
    <InlineData(Anos.Dez, 0, 3, AverbFinalMatricula.NaoTransita)>
    Public Sub TheYearOutcomeOfAScientificHumanisticCourseComesFromTheSecondaryGrids(ano As Anos, nExames As Integer, nNegativas As Integer, esperado As AverbFinalMatricula)
        ' With no exams and no negatives, year 11 gives Transita while year 12 gives Concluiu.
        Assert.Equal(esperado, MatrizSecCH.CalculaAverbamentoMatricula(ano, nExames, nNegativas))
    End Sub

    <Fact>
    Public Sub TheYearOutcomeOfAnArtisticCourseComesFromItsGridsBeforeAnyPlanIsLoaded()
        ' Both artistic grids are reached statically with no plan loaded, so they must answer on
        ' first use.
        Assert.Equal(AverbFinalMatricula.NaoTransita, MatrizSecArtistico.CalculaAverbamentoMatricula(Anos.Dez, 0, 3))
    End Sub

    <Fact>
    Public Sub TheYearOutcomeOfAnArtisticCoursesCommonPartComesFromItsGridBeforeAnyPlanIsLoaded()
        Assert.Equal(AverbFinalMatricula.SituacaoPendente, MatrizSecArtisticoComum.CalculaAverbamentoMatricula(Anos.Onze, 2, 1))
    End Sub

End Class
