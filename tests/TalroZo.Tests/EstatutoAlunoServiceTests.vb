Imports TalroZo.EnsinoBasico

Public Class EstatutoAlunoServiceTests

    ''' <summary>
    ''' Each row gives unjustified, then justified, recovered absences in argument order;
    ''' DBNull.Value leaves a count empty.
    ''' </summary>
    Private Shared Function Linhas(ParamArray faltas As Object()()) As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add("FaltasInJustificadasRecupera", GetType(Integer))
        dt.Columns.Add("FaltasJustificadasRecupera", GetType(Integer))
        For Each f In faltas
            dt.Rows.Add(f)
        Next
        Return dt
    End Function

    <Fact>
    Public Sub MeasuresAndTestsAddUpAndNullCountsAddNothing()
        Dim medidas = Linhas({2, DBNull.Value}, {3, 1})
        Dim provas = Linhas({DBNull.Value, 2})

        ' Unjustified absences total 2 + 3 = 5 and justified 1 + 2 = 3, with DBNull adding
        ' nothing. With a lesson length of 45 minutes, that gives 5 × 45 = 225 and 3 × 45 = 135.
        Dim totais = EstatutoAlunoService.SomaRecuperadas({medidas, provas}, 45)

        Assert.Equal(5, totais.TotalFI)
        Assert.Equal(3, totais.TotalFJ)
        ' Each recovered absence is one lesson of the class's length.
        Assert.Equal(TimeSpan.FromMinutes(225), totais.TotalHorasFI)
        Assert.Equal(TimeSpan.FromMinutes(135), totais.TotalHorasFJ)
    End Sub

End Class
