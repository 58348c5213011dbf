Imports TalroZo.DALDTOs
Imports TalroZo.Pessoal

''' <summary>The Social Security file's totals for the rates' grid and its lines' birth dates (Pessoal.SegurancaSocialService).</summary>
Public Class SegurancaSocialServiceTests

    ''' <summary>
    ''' Only the fields the grid reads are varied: source code, the two pay amounts, their sum as
    ''' the total, the sign and the employer's rate. Everything else is fixed.
    ''' </summary>
    Private Shared Function Linha(FF As String, R111 As Double, R123 As Double, Sinal As String, TaxaEntidade As Double) As DTOLinhaFicheiroSS
        Return New DTOLinhaFicheiroSS(0, 0, 0, 0, 1, "", "", "", "202403", "P", "P", Sinal, 30, FF, R111, R123, 0, R111 + R123, 11, TaxaEntidade, False, False)
    End Function

    <Fact>
    Public Sub TheGridHoldsTheEmployersShareBySourceAndTheSignedPayByRate()
        Dim S As New SegurancaSocialService
        Dim Linhas As New List(Of DTOLinhaFicheiroSS) From {
            Linha("111", 1000, 0, "+", 23.75), Linha("111", 100, 0, "-", 23.75), Linha("123", 0, 2000, "+", 22.3)}
        ' Source 0 takes every source. Grelha(0) and Grelha(1) hold the employer's share per
        ' source, Grelha(2) a single zero, and Grelha(3) the signed pay keyed by the rate written
        ' as text.
        Dim Grelha = S.GetDicionariosValoresGridTaxasSS_Ficheiro(2024, 3, Linhas, 0)

        ' The employer's part of each source: 23.75% of (1000 - 100) and 22.3% of 2000.
        Assert.Equal(213.75, Grelha(0)("111").Single())
        Assert.Equal(446.0, Grelha(1)("123").Single())
        Assert.Equal(0.0, Grelha(2).Values.Single().Single())
        ' The "-" line stays a separate negative entry under its rate instead of being netted
        ' against the "+" one.
        Assert.Equal({1000.0, -100.0}, Grelha(3)("23.75").ToArray())
        ' A rate key parses back to its number and to a label with two decimals in the current
        ' culture.
        Assert.Equal(Tuple.Create(23.75, "Taxa " & 23.75.ToString("0.00") & "%"), S.GetValorTaxaDoubleGridTaxasSS("23.75"))
        ' One source only.
        Assert.Equal({"22.3"}, S.GetDicionariosValoresGridTaxasSS_Ficheiro(2024, 3, Linhas, 123)(3).Keys.ToArray())
    End Sub

    <Fact>
    Public Sub ABeneficiarysRecordHoldsTheBirthDateOfItsLineIn118Characters()
        Dim T As New DataTable
        T.Columns.Add("DataNascimento", GetType(Date))
        ' One row with a birth date and one with DBNull. DataNascimentoFicheiroSS turns each into
        ' the text the line carries, giving the null one a default value.
        Dim Casos As New Dictionary(Of DataRow, String) From {{T.Rows.Add(#3/7/1980#), "19800307"}, {T.Rows.Add(DBNull.Value), "19000101"}}
        For Each Caso In Casos
            Dim L As New DTOLinhaFicheiroSS(0, 0, 0, 0, 1, "Ana", SegurancaSocialService.DataNascimentoFicheiroSS(Caso.Key), "12345678901", "202403", "P", "P", "+", 30, "111",
                                            1000, 0, 0, 1000, 11, 23.75, False, False)
            ' The generated text is split on either kind of line ending, and the single record
            ' starting with R2 is picked out.
            Dim R2 As String = (New ExportacoesService).GeraLinhasFicheiroSS(2024, 3, New List(Of DTOLinhaFicheiroSS) From {L}, 111, 34.75, "20001234567", "1", "500000000", "Escola", "202403", ".").
                ToString().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Single(Function(r) r.StartsWith("R2"))
            ' Number, centre, beneficiary and name (88 characters), then the birth date as yyyyMMdd.
            Assert.Equal(118, R2.Length)
            Assert.Equal(Caso.Value, R2.Substring(88, 8))
        Next
    End Sub

End Class
