Imports BriteRix.DAL

''' <summary>
''' The date ranges of DAL.UtilService: dates clamped to a period, the school week, Portugal's
''' holidays, the day columns of the monthly maps and dates read in the Portuguese form.
''' </summary>
Public Class DatasTests

    Private Shared Function D(y As Integer, m As Integer, dd As Integer) As Date
        ' Builds a date at midnight, to keep the expected values short.
        Return New Date(y, m, dd)
    End Function

    <Fact>
    Public Sub TheFirstWeekAfterADateWithoutAHolidaySkipsTheWeeksOf25AprilAnd1May()
        ' 25 April 2024 is a Thursday and 1 May a Wednesday, so the two following weeks are skipped.
        Dim semana = UtilService.DaDatasSemanaPosteriorMaisProximaSemFeriados(D(2024, 4, 17), False)

        ' 17 April 2024 is a Wednesday. The result is the first weekday run (Monday to Friday,
        ' since False leaves Saturday out) after the week of the 17th that holds no holiday.
        Assert.Equal({D(2024, 5, 6), D(2024, 5, 7), D(2024, 5, 8), D(2024, 5, 9), D(2024, 5, 10)}, semana)
    End Sub

    <Fact>
    Public Sub AWeekRunsFromMondayAndTakesSaturdayOnlyWhenAsked()
        ' Wednesday the 17th maps to Monday 15 through Friday 19. True adds Saturday the 20th.
        Assert.Equal({D(2024, 4, 15), D(2024, 4, 16), D(2024, 4, 17), D(2024, 4, 18), D(2024, 4, 19)}, UtilService.DaDatasSemana(D(2024, 4, 17), False))
        Assert.Equal(D(2024, 4, 20), UtilService.DaDatasSemana(D(2024, 4, 17), True).Last())
        ' A Sunday belongs to the week that began the Monday before, and the time of day is dropped.
        Assert.Equal(D(2024, 4, 15), UtilService.DaDatasSemana(New Date(2024, 4, 21, 18, 30, 0), False).First())
        ' A Monday maps to itself.
        Assert.Equal(D(2024, 4, 15), UtilService.DaDatasSemana(D(2024, 4, 15), False).First())
    End Sub

    <Fact>
    Public Sub TheHolidaysAreTheFixedOnesAndThoseThatFollowEaster()
        Dim c = UtilService.Datas
        ' 2000 is a century year, which checks the Gregorian correction of the Easter calculation.
        Assert.Equal(D(2024, 3, 31), c.DomingoPascoa(2024))
        Assert.Equal(D(2025, 4, 20), c.DomingoPascoa(2025))
        Assert.Equal(D(2000, 4, 23), c.DomingoPascoa(2000))
        ' Good Friday, Easter Sunday and Corpus Christi (60 days after Easter).
        Assert.True(c.DiaFeriado(D(2024, 3, 29)))
        Assert.True(c.DiaFeriado(D(2024, 3, 31)))
        Assert.True(c.DiaFeriado(D(2024, 5, 30)))
        For Each fixo In {D(2024, 1, 1), D(2024, 4, 25), D(2024, 5, 1), D(2024, 6, 10), D(2024, 8, 15), D(2024, 10, 5), D(2024, 11, 1), D(2024, 12, 1), D(2024, 12, 8), D(2024, 12, 25)}
            Assert.True(c.DiaFeriado(fixo), fixo.ToString("yyyy-MM-dd"))
        Next
        ' A time of day still matches, so only the date part is compared.
        Assert.True(c.DiaFeriado(New Date(2024, 12, 25, 10, 0, 0)))
        ' Maundy Thursday, Easter Monday and Christmas Eve are not holidays.
        Assert.False(c.DiaFeriado(D(2024, 3, 28)))
        Assert.False(c.DiaFeriado(D(2024, 4, 1)))
        Assert.False(c.DiaFeriado(D(2024, 12, 24)))
    End Sub

    <Fact>
    Public Sub ADateIsKeptInsideItsPeriodBroughtToItsStartOrPushedPastEveryPeriod()
        Dim inicio = D(2024, 9, 16), fim = D(2024, 12, 20), limite = D(2100, 1, 1)
        ' A date before inicio is brought up to inicio. A date inside the period is kept, and fim
        ' itself counts as inside.
        Assert.Equal(inicio, UtilService.GetDataEntreLimites(D(2024, 9, 1), inicio, fim, limite))
        Assert.Equal(D(2024, 10, 10), UtilService.GetDataEntreLimites(D(2024, 10, 10), inicio, fim, limite))
        Assert.Equal(fim, UtilService.GetDataEntreLimites(fim, inicio, fim, limite))
        ' A date past fim becomes limite, not fim.
        Assert.Equal(limite, UtilService.GetDataEntreLimites(D(2024, 12, 21), inicio, fim, limite))

        Assert.True(UtilService.DataEntreLimites(inicio, inicio, fim))
        Assert.True(UtilService.DataEntreLimites(fim, inicio, fim))
        ' One second past fim is outside, so the upper bound compares the full time and not just
        ' the day.
        Assert.False(UtilService.DataEntreLimites(fim.AddSeconds(1), inicio, fim))
    End Sub

    <Fact>
    Public Sub TheMonthlyMapHas23DayColumnsFilledWithZerosAfterTheWorkingDays()
        Dim uteis = UtilService.ConstroiListaDiasMes(4, 2024, True)
        ' April 2024 has 22 weekdays (1–5, 8–12, 15–19, 22–26, 29–30). That puts "30" at index 21
        ' and one "0" pad at index 22. 25 April is therefore kept; only weekends drop out.
        Assert.Equal(23, uteis.Count)
        Assert.Equal({"1", "2", "3", "4", "5", "8"}, uteis.Take(6))
        Assert.DoesNotContain("6", uteis)
        Assert.Equal("30", uteis(21))
        Assert.Equal("0", uteis(22))

        ' Every day of a month already fills more than the 23 columns.
        Dim todos = UtilService.ConstroiListaDiasMes(2, 2024, False)
        ' February 2024 gives 29 entries: no padding and no cut at 23.
        Assert.Equal(29, todos.Count)
        Assert.Equal("29", todos.Last())
    End Sub

    <Fact>
    Public Sub DatesAreReadInThePortugueseFormWhateverTheMachine()
        ' The day comes first whatever the machine's culture. True keeps only the date, and '-'
        ' works as a separator too.
        Assert.Equal(New Date(2021, 7, 31, 10, 30, 0), UtilService.CDateMinha("31/07/2021 10:30"))
        Assert.Equal(D(2021, 7, 31), UtilService.CDateMinha("31-07-2021 10:30", True))
        ' Nothing, DBNull and blank text all give Date.MinValue, not an exception.
        Assert.Equal(Date.MinValue, UtilService.CDateMinha(Nothing))
        Assert.Equal(Date.MinValue, UtilService.CDateMinha(DBNull.Value))
        Assert.Equal(Date.MinValue, UtilService.CDateMinha("  "))
        ' A Date value is accepted as is, and True drops its time.
        Assert.Equal(D(2020, 2, 29), UtilService.CDateMinha(New Date(2020, 2, 29, 8, 0, 0), True))

        Assert.Equal("05-03-2007", UtilService.DaFormatoDataCorrecto(D(2007, 3, 5)))
        ' Hour and minute are padded to two digits. Nothing gives "", and text that is not a time
        ' comes back unchanged.
        Assert.Equal("09:05", UtilService.ListarHora("9:5"))
        Assert.Equal("", UtilService.ListarHora(Nothing))
        Assert.Equal("manhã", UtilService.ListarHora("manhã"))
    End Sub

    <Fact>
    Public Sub AnAgeCountsOnlyTheBirthdaysAlreadyReached()
        ' Born 16 Sep 2008: on 15 Sep 2024 the 16th birthday is not reached, so 15; a day later,
        ' 16.
        Assert.Equal(15, UtilService.CalculaIdade(D(2008, 9, 16), D(2024, 9, 15)))
        Assert.Equal(16, UtilService.CalculaIdade(D(2008, 9, 16), D(2024, 9, 16)))
        ' A birth date after the reference date gives 0, not a negative age.
        Assert.Equal(0, UtilService.CalculaIdade(D(2025, 1, 1), D(2024, 9, 16)))
    End Sub

    <Fact>
    Public Sub TheSqlTextOfADateComparisonUsesTheDayInYyyyMMdd()
        ' SQLIsBetween drops the end's 23:00 and wraps the column in CONVERT(DATE, ...), so the
        ' whole end day matches. The ComHoras form keeps both times and compares the raw column.
        Assert.Equal("CONVERT(DATE, Data) BETWEEN '20240916' AND '20241220'", UtilService.SQLIsBetween("Data", D(2024, 9, 16), New Date(2024, 12, 20, 23, 0, 0)))
        Assert.Equal("Data BETWEEN '20240916 08:00:00' AND '20240916 18:30:00'", UtilService.SQLIsBetweenComHoras("Data", New Date(2024, 9, 16, 8, 0, 0), New Date(2024, 9, 16, 18, 30, 0)))
        Assert.Equal("CONVERT(DATE, Data) <= '20240101'", UtilService.SQLDateLessOrEqual("Data", D(2024, 1, 1)))
        Assert.Equal("(1, 2, 3)", UtilService.BuildIN({1, 2, 3}))
        ' Strings are quoted, with inner quotes doubled. Dates are quoted as yyyyMMdd.
        Assert.Equal("('O''Neil', 'Ana')", UtilService.BuildIN({"O'Neil", "Ana"}))
        Assert.Equal("('20240916')", UtilService.BuildIN({D(2024, 9, 16)}))
        ' An empty list gives "(0)", so IN () stays valid SQL. The second argument replaces that
        ' placeholder.
        Assert.Equal("(0)", UtilService.BuildIN(New List(Of Integer)))
        Assert.Equal("(-1)", UtilService.BuildIN(New List(Of Integer), "-1"))
    End Sub

End Class
