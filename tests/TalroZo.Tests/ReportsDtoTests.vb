Imports TalroZo.DALDTOs

Public Class ReportsDtoTests

    <Fact>
    Public Sub TheQtrFiguresTakeTheGirlsFirstAndAddBothGenders()
        ' The girls (15) come before the boys (12), and the total is given as the text "27". The
        ' two percentages, 52 and 48, add up to "100".
        Dim inscritos As New DTOQTR1.Alunos(15, 12, 52, 48)
        Dim qtr1 As New DTOQTR1(7, "5º ano", inscritos, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        Assert.Equal(15, qtr1.Inscritos.TotalFeminino)
        Assert.Equal("27", qtr1.Inscritos.Total)
        Assert.Equal("100", qtr1.Inscritos.TotalPercentagem)
        ' Without arguments every category is there and reads zero.
        Assert.Equal("0", New DTOQTR1().ExcluidosPorFaltas.Total)

        ' The school year text sits among the counts. The ten figures come back in the order they
        ' were passed.
        Dim qtr4 As New DTOQTR4(7, 10, 5, 3, 2, "5º ano", 4, 6, 1, 3, 5, 2)
        Assert.Equal({10, 5, 3, 2}, {qtr4.ZeroNegativas, qtr4.UmaNegativa, qtr4.DuasNegativas, qtr4.TresOuMaisNegativas})
        Assert.Equal({4, 6, 1}, {qtr4.NegativaPortugues, qtr4.NegativaMatematica, qtr4.NegativaPortuguesEMatematica})
        Assert.Equal({3, 5, 2}, {qtr4.NegativaPortuguesExame, qtr4.NegativaMatematicaExame, qtr4.NegativaPortuguesEMatematicaExame})
    End Sub

    <Fact>
    Public Sub TheSpecialNeedsRecordsKeepEachRemarkAndNeedInItsPlace()
        ' The three remarks and class id 12 read back from the positions they were given in.
        Dim proposto As New DtoAlunoPropostoParaEnsinoEspecial(3, 40, "Ana", "5A", "5º ano", "01/10/2024", "AP", "FA", "FC", 12)
        Assert.Equal({"AP", "FA", "FC"}, {proposto.observacoesAP, proposto.observacoesFA, proposto.observacoesFC})
        Assert.Equal(12, proposto.idTurma)

        ' The first and fourth flags read as vision and cognitive needs, and the eighth reads as
        ' confirmed.
        Dim decisao As New DtoDecisaoEnsinoEspecial(True, False, False, True, False, False, False, True, "motivo", "02/11/2024")
        Assert.True(decisao.temNecessidadesVisao AndAlso decisao.temNecessidadesCognitiva AndAlso decisao.necessidadeConfirmada)
        Assert.False(decisao.temNecessidadesAudicao OrElse decisao.temNecessidadesComunicacional)
    End Sub

End Class
