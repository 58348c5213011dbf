Imports TalroZo.EnsinoBasico

''' <summary>The final exams of basic education by school year (EnsinoBasico.PFEBCodigosPriCiclo, ENEBCodigosSegCiclo).</summary>
Public Class PFEBCodigosPriCicloTests

    ''' <summary>
    ''' Each constructor takes a year and a flag. For the years shown no exam code comes back, and
    ''' the 2018 discipline table has no rows.
    ''' </summary>
    <Fact>
    Public Sub TheFourthAndSixthYearExamsAreNotSatOutsideTheirYearsExceptInTheAzores()
        Assert.Empty(New PFEBCodigosPriCiclo(2011, False).GetProveCode())
        Assert.Empty(New PFEBCodigosPriCiclo(2015, False).GetProveCode())
        Assert.Empty(New ENEBCodigosSegCiclo(2010, True).GetProveCode())
        Assert.Empty(New ENEBCodigosSegCiclo(2018, False).GetDisciplineCode().Rows)
    End Sub

End Class
