' Pins down the shared helper class through literal examples, one area per test: reading numbers,
' booleans and dates from text, school years and working days, sorting and filling DataTables,
' ordering lists, SQL fragments that use parameters, shortening names, identity documents,
' enrolment dates, CEF formulas, merging PDFs, rounding and decimal text. A changed rule in any
' helper shows up as a failing expected value here.
Imports System.Data
Imports TalroZo.EnsinoBasico

''' <summary>
''' The shared helpers of the services (GLOBAL_.UtilService, one class with EnsinoBasico.UtilService):
''' values read from text, tables sorted and filled, SQL text with parameters, names, identity
''' documents, dates, the enrolment limits and the CEF rules.
''' </summary>
Public Class UtilServiceTests

    <Fact>
    Public Sub OneClassAnswersUnderBothNamesWith009sHelpersIncluded()
        ' BuildIN comes from BriteRix.DAL.UtilService through the inheritance.
        Assert.Equal("(1, 2)", GLOBAL_.UtilService.BuildIN({1, 2}))
        ' Under the GLOBAL_ name the comma is still read as the decimal separator: 7,5 is 7.5,
        ' which comes out as 8.
        Assert.Equal(8, GLOBAL_.UtilService.CInteger("7,5"))
    End Sub

    <Fact>
    Public Sub ValuesAreReadFromTextWithACommaOrAPointAndFallBackToTheDefault()
        ' Both separators give 14.5; unparsable text yields the optional default (-1 here), and
        ' DBNull yields 0 when no default is given.
        Assert.Equal(14.5, UtilService.CDouble("14,5"))
        Assert.Equal(14.5, UtilService.CDouble("14.5"))
        Assert.Equal(-1.0, UtilService.CDouble("E", -1))
        Assert.Equal(0.0, UtilService.CDouble(DBNull.Value))
        Assert.Equal(12, UtilService.CInteger(" 12 "))
        Assert.Equal(3, UtilService.CInteger("abc", 3))
        Assert.True(UtilService.CBoolean("Sim"))
        Assert.False(UtilService.CBoolean("0"))
        ' A zero written with a comma still counts as zero and becomes an empty string; other
        ' values come back as their text.
        Assert.Equal("", UtilService.IfZeroReturnEmptyValue("0,0"))
        Assert.Equal("15", UtilService.IfZeroReturnEmptyValue(15))
    End Sub

    <Fact>
    Public Sub ADateMustComeAfter1900AndATimeMustBeOfTheDay()
        ' Day/month/year text is accepted; 1 January 1900 is refused because the date must be
        ' later, and an empty string or an impossible day such as 31 February is not a date.
        Assert.True(UtilService.EData("31/07/2021"))
        Assert.False(UtilService.EData(New Date(1900, 1, 1)))
        Assert.False(UtilService.EData(""))
        Assert.False(UtilService.EData("31/02/2021"))
        Assert.True(UtilService.EHora("9:05"))
        Assert.False(UtilService.EHora("25:00"))
        ' Parsing uses the exact format given, so a text in another layout gives Nothing instead
        ' of an exception.
        Assert.Equal(New Date(2021, 7, 31), UtilService.CDateMinhaNullable("07/31/2021", "MM/dd/yyyy").Value)
        Assert.Null(UtilService.CDateMinhaNullable("31-07-2021", "MM/dd/yyyy"))
        ' From 08:20 to 09:10 is 50 minutes; an end before the start yields zero rather than a
        ' negative span.
        Assert.Equal(TimeSpan.FromMinutes(50), UtilService.CalculaDiferencaEntreHoras("08:20", "09:10"))
        Assert.Equal(TimeSpan.Zero, UtilService.CalculaDiferencaEntreHoras("10:00", "09:00"))
        Assert.Equal("01:02:03", UtilService.GetContagemDiferencaEntreHoras(New Date(2021, 1, 1, 8, 0, 0), New Date(2021, 1, 1, 9, 2, 3)))
    End Sub

    <Fact>
    Public Sub SchoolYearsStartInSeptemberAndWorkingDaysSkipWeekendsAndHolidays()
        ' A date from September on belongs to the school year starting that year, earlier months
        ' to the one before: March 2021 gives 2020 and 15 September 2021 gives 2021.
        Assert.Equal({2020, 2021}, UtilService.GetSchoolYears({New Date(2021, 3, 1), New Date(2021, 9, 15)}).ToArray())
        ' December 2021: 23 weekdays less the holidays of the 1st and the 8th.
        Assert.Equal(21, UtilService.DiasUteisMes(12, 2021).Count)
        ' The month dictionary is keyed from 1, so 3 is March, and weekday 2 is Monday.
        Assert.Equal("Março", UtilService.GetDicionarioMeses()(3))
        Assert.Equal("segunda-feira", UtilService.DaDiaSemanaTexto(2))
    End Sub

    <Fact>
    Public Sub SortDTSortsAsTheTypeWhenEveryValueConvertsElseAsPortugueseText()
        Dim dt As New DataTable()
        dt.Columns.Add("Num", GetType(String))
        dt.Columns.Add("Nome", GetType(String))
        dt.Rows.Add("10", "Bruno")
        dt.Rows.Add("9", "álvaro")
        dt.Rows.Add(DBNull.Value, "Carla")

        ' Every non-null Num converts to Integer, so the sort is numeric and True is ascending:
        ' the null row first, then 9 before 10, which text order would reverse.
        Dim porNumero = UtilService.SortDT(Of Integer)(dt, "Num", True)
        Assert.Equal({"Carla", "álvaro", "Bruno"}, porNumero.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Nome"))).ToArray())
        ' Names do not convert to Integer, so they are sorted as text, ignoring case and accents' order.
        Dim porNome = UtilService.SortDT(Of Integer)(dt, "Nome", False)
        Assert.Equal({"Carla", "Bruno", "álvaro"}, porNome.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Nome"))).ToArray())
        Assert.Equal(3, dt.Rows.Count)
    End Sub

    <Fact>
    Public Sub SetValueToCellsOnFillsTheEmptyCellsOfTheRowsThatMatchAndAddsAMissingColumn()
        Dim dt As New DataTable()
        dt.Columns.Add("Disciplina", GetType(String))
        dt.Rows.Add("Português")
        dt.Rows.Add(DBNull.Value)

        ' The second argument is a row filter and the third a column name and value separated by
        ' #; only the row matching IS NULL is filled, the Português row is left.
        UtilService.SetValueToCellsOn(dt, "Disciplina IS NULL", "Disciplina # <Todas>")
        ' An empty filter matches every row, and the missing Periodo column is created as Integer
        ' with 0 in each row.
        UtilService.SetValueToCellsOn(dt, "", "Periodo # 0")

        Assert.Equal({"Português", "<Todas>"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Disciplina"))).ToArray())
        Assert.Equal(GetType(Integer), dt.Columns("Periodo").DataType)
        Assert.All(dt.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(0, CInt(r("Periodo"))))
    End Sub

    <Fact>
    Public Sub ListsAreSplitInPartsAndStudentsSortedByNameProcessOrNumber()
        ' Five items in parts of two give sizes 2, 2 and 1; a range whose start is past its end is
        ' empty.
        Assert.Equal({2, 2, 1}, UtilService.GetSplittedList({1, 2, 3, 4, 5}, 2).Select(Function(p) p.Count).ToArray())
        Assert.Empty(UtilService.ForXtoY(5, 4))

        Dim alunos = {Tuple.Create("Rui", 2, 30), Tuple.Create("Ana", 3, 10), Tuple.Create("Zé", 1, 20)}
        Dim ordem = Function(alfabetica As Boolean, processo As Boolean) As String()
                        Dim lista As IEnumerable(Of Tuple(Of String, Integer, Integer)) = alunos
                        UtilService.SetStudentsSorted(lista, Function(a) a.Item1, Function(a) a.Item2, Function(a) a.Item3, alfabetica, processo)
                        ' The method assigns a sorted List back to the variable it is given, which
                        ' is why the order is read from lista and not from alunos.
                        Assert.IsType(Of List(Of Tuple(Of String, Integer, Integer)))(lista)
                        Return lista.Select(Function(a) a.Item1).ToArray()
                    End Function
        ' (False, True) orders by the third values 10, 20, 30, giving Ana, Zé, Rui; (False, False)
        ' by the second values 1, 2, 3, giving Zé, Rui, Ana.
        Assert.Equal({"Ana", "Rui", "Zé"}, ordem(True, True))
        Assert.Equal({"Ana", "Zé", "Rui"}, ordem(False, True))
        Assert.Equal({"Zé", "Rui", "Ana"}, ordem(False, False))
    End Sub

    <Fact>
    Public Sub TheSqlTextTakesItsValuesAsParameters()
        ' A parameter name gets an @ prefix when it lacks one and keeps it when present, so Inicio
        ' and @Fim both become parameters.
        Assert.Equal("CONVERT(DATE, Dia) BETWEEN CONVERT(DATE, @Inicio) AND CONVERT(DATE, @Fim)", UtilService.SQLIsBetweenParam("Dia", "Inicio", "@Fim"))
        ' Adding @@DATEFIRST makes the value 0 for Sunday through 6 for Saturday whatever the
        ' server's first day, as DayOfWeek counts; Monday and Friday give IN (1, 5), just the two
        ' days passed.
        Assert.Equal("CONVERT(DATE, Dia) BETWEEN CONVERT(DATE, @a) AND CONVERT(DATE, @b) AND (DATEPART(WEEKDAY, Dia) + @@DATEFIRST - 1) % 7 IN (1, 5)",
                     UtilService.SQLIsBetween("Dia", "a", "b", DayOfWeek.Monday, DayOfWeek.Friday))
        Assert.Equal("CONVERT(DATE, Dia) = CONVERT(DATE, @data)", UtilService.SQLDateEqual("Dia", "@data "))
        Assert.Equal("CONVERT(DATE, Dia) > CONVERT(DATE, @data)", UtilService.SQLDateGreater("Dia", "data"))
        Assert.Equal("Nome LIKE '%' + @filter + '%'", UtilService.BuildLikeParam("Nome", "@filter"))
        ' A Date still gives 009's literal form.
        Assert.Equal("CONVERT(DATE, Dia) = '20210731'", UtilService.SQLDateEqual("Dia", New Date(2021, 7, 31)))
    End Sub

    <Fact>
    Public Sub NamesAreShortenedUntilTheyDiffer()
        ' A full name keeps only its first and last names, capitalised on each initial.
        Assert.Equal("Ana Silva", UtilService.ReduzNomeEColocaPriLetraMaiuscula("ANA MARIA DA SILVA"))
        Assert.Equal("Ana Maria Costa Silva", UtilService.ReduzPara4NomesEColocaPriLetraMaiuscula("ana maria joana costa silva"))
        Assert.Equal("José dos Santos e Sousa", UtilService.ToProperCase("JOSÉ DOS SANTOS E SOUSA"))

        Dim nomes As New Dictionary(Of Integer, String) From {{1, "Ana Maria Silva"}, {2, "Ana Rita Silva"}, {3, "Rui Costa"}}
        ' Both Ana entries would shorten to Ana Silva by the rule above, so they keep their middle
        ' names to stay distinct; Rui Costa has nothing to shorten.
        Dim curtos = UtilService.ReduzNomesMantendoDiferencasEntreEles(nomes)
        Assert.Equal("Ana Maria Silva", curtos(1))
        Assert.Equal("Ana Rita Silva", curtos(2))
        Assert.Equal("Rui Costa", curtos(3))
        ' For caaaasa the repeated a is returned; with one a fewer, caaasa, the fallback # comes
        ' back.
        Assert.Equal("a"c, UtilService.CharItIsRepetingX("caaaasa", 3, "#"c))
        Assert.Equal("#"c, UtilService.CharItIsRepetingX("caaasa", 3, "#"c))
    End Sub

    <Fact>
    Public Sub IdentityNumbersAreCheckedByTheirCheckDigits()
        Assert.True(UtilService.ValidaNIF("123456789"))
        Assert.False(UtilService.ValidaNIF("123456780"))
        Assert.False(UtilService.ValidaNIF("12345678"))
        Assert.True(UtilService.VerificaCCValido("00000000 0 ZZ4"))
        Assert.False(UtilService.VerificaCCValido("00000000 0 ZZ5"))
        Assert.Equal(TipoIdentificacaoEnum.CC, UtilService.VerificaTipoDocumentoPossivel("00000000 0 ZZ4"))
        Assert.Equal(TipoIdentificacaoEnum.BI, UtilService.VerificaTipoDocumentoPossivel("1234567"))
        Assert.Equal(TipoIdentificacaoEnum.Outro, UtilService.VerificaTipoDocumentoPossivel("P123456"))
        Assert.True(UtilService.IsCellPhoneNumber("+351 912 345 678"))
        Assert.False(UtilService.IsCellPhoneNumber("212345678"))
        Assert.Equal("Cartão Cidadão", UtilService.DaTipoIdentificacao(5))
        Assert.Contains("CC", UtilService.DaTipoIdentificacao(True).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Abrev"))))
    End Sub

    <Fact>
    Public Sub TheDatesOfAnEnrolmentStartAtItsEntryAndEndWhenItLeaves()
        Dim periodos As New List(Of Date) From {New Date(2021, 9, 15), New Date(2022, 6, 30)}
        ' Enrolled (1): only the entry date counts.
        Assert.Equal({New Date(2021, 10, 4), New Date(2022, 6, 30)}, UtilService.LimitaDatas(periodos, New Date(2021, 10, 4), 1, New Date(2022, 1, 10)).ToArray())
        ' Transferred (3): up to the day of the transfer.
        Assert.Equal({New Date(2021, 9, 15), New Date(2022, 1, 10)}, UtilService.LimitaDatas(periodos, Date.MinValue, 3, New Date(2022, 1, 10)).ToArray())
        Assert.Equal({1, 4, 6, 8}, UtilService.GetSituacoesMatriculadoComEF())
    End Sub

    <Fact>
    Public Sub CefGradesAndLessonTimesFollowTheirFormulas()
        ' From 15 and 13 the practical component is 14.3, not their plain mean of 14.
        Assert.Equal(14.3, UtilService.DaMediaComponentePraticaCEF(15, 13))
        ' (12 + 13 + 2 × 14 + 15) / 5 = 13.6; with the first two components alone, 12.5 rounds up.
        Assert.Equal(14.0, UtilService.DaClassificacaoFinalCursoCEF(12, 13, 14, 15))
        Assert.Equal(13.0, UtilService.DaClassificacaoFinalCursoCEF(12, 13))
        Assert.Equal(14.0, UtilService.CalculaTempo(10, 45))
        Assert.Equal(8, UtilService.DaNumeroMaximoFaltas(4, 1))
        Assert.Equal(ModalidadeDeEnsino.Recorrente, UtilService.GetModalidadeFromAppItem(MilaLia.Core.Shared.AppItem.GalmelioRecorrente))
    End Sub

    <Fact>
    Public Sub ThePagesOfSeveralPdfsBecomeOnePdf()
        ' Builds an in-memory PDF with the given number of blank pages; Save with False leaves the
        ' stream open so it can be handed on.
        Dim pdf = Function(paginas As Integer) As IO.Stream
                      Dim d As New PdfSharp.Pdf.PdfDocument()
                      For i As Integer = 1 To paginas
                          d.AddPage()
                      Next
                      Dim ms As New IO.MemoryStream()
                      d.Save(ms, False)
                      Return ms
                  End Function
        Dim junto = UtilService.JuntarVariosPDFsNumSo(New List(Of IO.Stream) From {pdf(2), pdf(1)}, True, False)
        Using lido = PdfSharp.Pdf.IO.PdfReader.Open(New IO.MemoryStream(junto), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            Assert.Equal(3, lido.PageCount)
        End Using
        Assert.Null(UtilService.JuntarVariosPDFsNumSo(New List(Of IO.Stream), False, False))
    End Sub

    <Fact>
    Public Sub RoundingIsHalfAwayFromZeroAndRoundingUpTakesAnyRemainderUp()
        ' Halves go away from zero: -2.45 to one place gives -2.5, not the -2.4 that rounding to
        ' even would give.
        Assert.Equal(2.35, UtilService.Arredonda(2.345, 2, False))
        Assert.Equal(-2.5, UtilService.Arredonda(-2.45, 1, False))
        ' Rounding up lifts any remainder, so 2.001 becomes 2.01, while an exact 2.0 stays.
        Assert.Equal(2.01, UtilService.Arredonda(2.001, 2, True))
        Assert.Equal(2.0, UtilService.Arredonda(2.0, 2, True))
    End Sub

    <Fact>
    Public Sub TwoDecimalPlacesUnderACommaCultureAreWrittenWithAPoint()
        Dim antes = Threading.Thread.CurrentThread.CurrentCulture
        ' InvariantCulture is read-only, so a clone is taken before the separators are changed.
        Dim c = CType(Globalization.CultureInfo.InvariantCulture.Clone(), Globalization.CultureInfo)
        c.NumberFormat.NumberDecimalSeparator = ","
        c.NumberFormat.NumberGroupSeparator = "."
        Try
            Threading.Thread.CurrentThread.CurrentCulture = c
            ' The text is read under the comma culture and written back with a point and exactly
            ' two decimals, padding 1.234,5 to 1234.50.
            Assert.Equal("1234.56", UtilService.ColocaZerosNasCasasDecimais("1.234,56"))
            Assert.Equal("1234.50", UtilService.ColocaZerosNasCasasDecimais("1.234,5"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = antes
        End Try
    End Sub


End Class
