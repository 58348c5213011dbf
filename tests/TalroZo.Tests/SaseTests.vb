Imports System.Data
Imports TalroZo.SASE

Public Class SaseTests

    ''' <summary>
    ''' Builds candidatura rows in the order of the columns the totals read: bracket, year code,
    ''' special needs, repeating, book loan and number of merit grants.
    ''' </summary>
    Private Shared Function Candidaturas(ParamArray linhas As Object()()) As DataRow()
        Dim dt As New DataTable
        dt.Columns.Add("Fk_Escalao", GetType(Integer))
        dt.Columns.Add("Fk_Ano", GetType(Integer))
        dt.Columns.Add("AlunoNEE", GetType(Boolean))
        dt.Columns.Add("Repetente", GetType(Boolean))
        dt.Columns.Add("EmprestimoLivros", GetType(Boolean))
        dt.Columns.Add("N_BolsasMerito", GetType(Integer))
        For Each l In linhas
            dt.Rows.Add(l)
        Next
        Return dt.Select()
    End Function

    ''' <summary>
    ''' Builds bonus rows of bracket, year code and bonus code.
    ''' </summary>
    Private Shared Function Bonificacoes(ParamArray linhas As Object()()) As DataRow()
        Dim dt As New DataTable
        dt.Columns.Add("Fk_Escalao", GetType(Integer))
        dt.Columns.Add("Fk_Ano", GetType(Integer))
        dt.Columns.Add("Fk_Bonificacao", GetType(Integer))
        For Each l In linhas
            dt.Rows.Add(l)
        Next
        Return dt.Select()
    End Function

    ''' <summary>
    ''' Maps bracket index 1, 2 and 3 to the Fk_Escalao values 10, 20 and 30 that the rows use.
    ''' </summary>
    Private Shared ReadOnly Escaloes As New Dictionary(Of Integer, List(Of Integer)) From {
        {1, New List(Of Integer) From {10}}, {2, New List(Of Integer) From {20}}, {3, New List(Of Integer) From {30}}}

    <Fact>
    Public Sub TheSS10RowCountsRepeatersBracketsAndSpecialNeedsInTheirColumns()
        ' Five rows: A not repeating, A repeating with special needs, B, C repeating, and one with
        ' bracket 99, which is not in the map.
        Dim t = New ImpressoesService().CalculaTotaisAlunosABonificareBolsasMerito(
            Candidaturas({10, 5, False, False, False, 0}, {10, 5, True, True, False, 0}, {20, 5, False, False, False, 0}, {30, 5, False, True, False, 0}, {99, 5, False, False, False, 0}),
            Bonificacoes(), New List(Of Integer), Escaloes)

        ' The result always has 22 counters, whatever the input.
        Assert.Equal(22, t.Count)
        Assert.Equal(5, t(5))   ' every candidatura counts in the total, also one of no bracket
        Assert.Equal(1, t(4))   ' special needs
        Assert.Equal(1, t(0))   ' A, not repeating
        Assert.Equal(1, t(1))   ' A, repeating
        Assert.Equal(1, t(2))   ' B, not repeating
        Assert.Equal(1, t(18))  ' C, repeating
    End Sub

    <Fact>
    Public Sub BooksGoToTheLoanColumnForBorrowersAndMaterialAndGrantsFollowTheirBracket()
        ' Both bracket-A pupils are in year 7, where their bracket has bonus 5. The one with
        ' EmprestimoLivros True is counted under loans instead of books, so each of those columns
        ' holds 1.
        Dim t = New ImpressoesService().CalculaTotaisAlunosABonificareBolsasMerito(
            Candidaturas({10, 7, False, False, False, 0}, {10, 7, False, False, True, 0}, {20, 7, False, False, False, 5}, {30, 8, False, False, False, 6}),
            Bonificacoes({10, 7, 5}, {20, 7, 2}, {30, 7, 5}), New List(Of Integer) From {5, 6}, Escaloes)

        Assert.Equal(1, t(6))   ' LivrosA
        Assert.Equal(1, t(10))  ' EmprestimoA
        Assert.Equal(1, t(9))   ' MaterialB
        Assert.Equal(0, t(19))  ' C's books bonus is for year code 7, the pupil is in 8
        ' The B and C pupils hold merit grants 5 and 6, both in the list passed above, and each is
        ' counted under its own bracket.
        Assert.Equal(1, t(13))  ' BolsasB
        Assert.Equal(1, t(14))  ' BolsasC
    End Sub

    <Fact>
    Public Sub TheCourseLabelsFollowTheCourseTypeIndex()
        Dim s As New ImpressoesService()
        ' Index 0, 1 and 2 pick the course type, and each label keeps a leading space.
        Assert.Equal(" Científico-Humanísticos", s.GetTextoCursos(0))
        Assert.Equal(" Tecnológicos", s.GetTextoCursos(1))
        Assert.Equal(" Profissionais", s.GetTextoCursos(2))
    End Sub

    <Fact>
    Public Sub TheYearCodesFallIntoTheirCycles()
        ' Year codes map to cycle indexes: 3 to 0, 5 and 8 to 1, 10 to 2, 13 to 3, and 14 to 4.
        Assert.Equal(0, MISIService.CicloDoAno(3))
        Assert.Equal(1, MISIService.CicloDoAno(5))
        Assert.Equal(1, MISIService.CicloDoAno(8))
        Assert.Equal(2, MISIService.CicloDoAno(10))
        Assert.Equal(3, MISIService.CicloDoAno(13))
        Assert.Equal(4, MISIService.CicloDoAno(14))
    End Sub

    <Fact>
    Public Sub TheThirdQuarterIsJulyAndAugustAndTheFourthRunsToDecember()
        Dim inicio As Date, fim As Date
        ' Both dates are returned by reference. The end is the first day after the range, so one
        ' quarter's end is the next quarter's start.
        MISIService.PeriodoDoTrimestre(2024, 3, inicio, fim)
        Assert.Equal(New Date(2024, 7, 1), inicio)
        Assert.Equal(New Date(2024, 9, 1), fim)
        MISIService.PeriodoDoTrimestre(2024, 4, inicio, fim)
        Assert.Equal(New Date(2024, 9, 1), inicio)
        Assert.Equal(New Date(2025, 1, 1), fim)
    End Sub

    <Fact>
    Public Sub ACanteenIsExportedUnderItsMisiCodeCutToTheGivenLength()
        Dim s As New MISIService()
        ' The code is trimmed and then cut to the given length: 20 keeps all 7 characters, 3 keeps
        ' the first 3.
        Assert.Equal("1234567", s.GetCodigoEscolasMISIExportacao(" 1234567 ", 20, 0, 2024, 3))
        Assert.Equal("123", s.GetCodigoEscolasMISIExportacao("1234567", 3, 0, 2024, 3))
    End Sub

End Class
